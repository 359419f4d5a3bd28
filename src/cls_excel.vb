''' <summary>
''' Writes single-sheet .xls reports from an ArrayList whose elements are read by late-bound member
''' names: a time card, a schedule list, work-hour totals, a work list and a weekly report, plus a
''' fixed schedule-list layout with no data. Each method uses the one shared Form1.XlsCreator1
''' component in the same order. It calls CreateBook, names sheet 0, sets column widths and row
''' heights, and writes a title in A2, worker labels from row 3 and a bordered header in row 6.
''' Where there is data, it writes rows from row 7 and, in some reports, a SUM footer, then saves
''' with CloseBook(True). Because the methods share that component and most read Form1.FORM01_YYYYMM
''' for the title, one call has to finish before the next CreateBook. The five report methods close
''' the book unsaved on an exception and rethrow it.
''' </summary>
Public Class cls_excel

    ''' <summary>
    ''' エクセル作成クラス(タイムカード)
    ''' </summary>
    ''' <param name="a_fnm"></param>
    ''' <param name="dat"></param>
    ''' <remarks></remarks>
    Public Shared Sub Build_Excel(ByVal a_fnm As String, _
                                  ByVal dat As ArrayList)
        ' Builds the time card: one row per element with date, clock-in, clock-out, hours and
        ' break, then totals of the two numeric columns. Elements are accessed late-bound, so each
        ' must expose user_id, s_date, start_date, end_date, sagyou and kyukei, or the access
        ' throws at run time. The worker ID in B3 is taken straight from dat(0).user_id.
        Dim sheet_name As String
        Dim user_id As String
        Dim user_name As String

        Dim i As Integer

        ' c_day through c_jisseki hold column letters; joining one with a row number gives an
        ' address such as "D9" for Cell.
        Dim c_day As Object
        Dim c_sin As Object
        Dim c_tai As Object
        Dim c_sagyo As Object
        Dim c_koukei As Object
        Dim c_jisseki As Object

        ' c_last is the sheet row of the element being written and, after the loop, the last data
        ' row that the footer sums up to.
        Dim c_last As Integer

        Try

            sheet_name = "タイムカード"
            user_id = "作業者ID： "
            user_name = "作業者名： "


            '------------
            'シート設定
            '------------
            'workbookを準備する
            With Form1.XlsCreator1
                '-ブック作成
                .CreateBook(a_fnm & ".xls", 3, ExcelCreator.xlVersion.VERSION_97_2000)

                '　デフォルトサイズ
                '"縦幅:14.0625"
                '"横幅:8.38"

                .SheetNo = 0
                ' Sheet 0 is the first sheet of the new book, and it is the only sheet named and
                ' filled.
                .SheetName = sheet_name

                'セルの横幅設定
                .Cell("A1").ColWidth = 15
                ' Column A holds the date text, B to E the short time and hour values, and F is
                ' the wide column headed 備考, which is bordered but never filled.
                .Cell("B1:E1").ColWidth = 5
                .Cell("F1").ColWidth = 45

                '行の高さ設定
                .Cell("A2").RowHeight = 30
                .Cell("A3:A5").RowHeight = 15
                ' Data start at row 7, so the height of 22 covers up to 29 elements (rows 7 to
                ' 35). Later rows keep the default height and fall outside the A1:F35 range that
                ' is vertically centred next.
                .Cell("A6:A35").RowHeight = 22

                'セルの縦位置(全体設定)
                .Cell("A1:F35").Attr.PosVert = ExcelCreator.xlPosVert.V_SENTER

                'タイトル
                .Cell("A2").Str = Left(Form1.FORM01_YYYYMM, 7) & " " & sheet_name
                ' The title is the first seven characters of Form1.FORM01_YYYYMM plus the sheet
                ' name; a shorter value is used whole, since Left does not throw when the length
                ' exceeds the string.
                .Cell("A2").Attr.FontPoint = 20
                .Cell("A2").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD

                'ユーザー情報
                .Cell("A3").Str = "作業者ID："
                ' With an empty list, B3 stays blank; the guard keeps dat(0) from throwing
                ' ArgumentOutOfRangeException.
                If dat.Count > 0 Then
                    .Cell("B3").Str = dat(0).user_id
                End If
                ' The bold range A3:B4 includes row 4, although this sheet writes nothing there.
                .Cell("A3:B4").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD
                .Cell("A3:D3").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                'テーブルヘッダー
                .Cell("A6").Str = "日付"
                .Cell("B6").Str = "出勤"
                .Cell("C6").Str = "退勤"
                .Cell("D6").Str = "工数"
                .Cell("E6").Str = "休憩"
                .Cell("F6").Str = "備考"
                ' Header cells are centred and get top and bottom hairlines, right hairlines on
                ' each of A to F, and a left hairline on A, which together outline every header
                ' cell.
                .Cell("A6:F6").Attr.PosHorz = ExcelCreator.xlPosHorz.H_SCENTER
                .Cell("A6:F6").Attr.LineTop = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6:F6").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6").Attr.LineLeft = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("B6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("C6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("D6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("E6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("F6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6:F6").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD

                c_day = "A"
                c_sin = "B"
                c_tai = "C"
                c_sagyo = "D"
                c_koukei = "E"
                c_jisseki = "F"
                c_last = 0

                ' Skipping this block for an empty list also skips the footer, so no SUM row is
                ' written without elements.
                If dat.Count > 0 Then
                    For i = 0 To dat.Count - 1
                        ' Element i lands on row i + 7. With three elements the rows are 7, 8 and
                        ' 9, c_last ends at 9, and the footer on row 10 gets =SUM(D7:D9) and
                        ' =SUM(E7:E9).
                        c_last = i + 7
                        .Cell(c_day & CStr(c_last)).Str = dat(i).s_date
                        .Cell(c_sin & CStr(c_last)).Str = dat(i).start_date
                        .Cell(c_tai & CStr(c_last)).Str = dat(i).end_date
                        ' Hours and break are written with .Double so the footer SUMs add them as
                        ' numbers; the late-bound value is converted on assignment.
                        .Cell(c_sagyo & CStr(c_last)).Double = dat(i).sagyou
                        .Cell(c_koukei & CStr(c_last)).Double = dat(i).kyukei

                        ' Each row gets a left border on A, right borders on A to F and a bottom
                        ' border across A:F, closing the grid one row at a time.
                        .Cell(c_day & CStr(c_last)).Attr.LineLeft = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_day & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_sin & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_tai & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_sagyo & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_koukei & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_jisseki & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE

                        .Cell(c_day & CStr(c_last) & ":" & c_jisseki & CStr(c_last)).Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                        ' Hours and break are right-aligned like numbers, while the header above
                        ' stays centred.
                        .Cell(c_sagyo & CStr(c_last)).Attr.PosHorz = ExcelCreator.xlPosHorz.H_RIGHT
                        .Cell(c_koukei & CStr(c_last)).Attr.PosHorz = ExcelCreator.xlPosHorz.H_RIGHT
                    Next

                    'テーブルフッダー
                    .Cell(c_tai & CStr(c_last + 1)).Str = "計"
                    ' The SUM ranges start at the fixed literals D7 and E7, the first data row,
                    ' and end at c_last. Moving the table would require changing both the i + 7
                    ' offset and these literals.
                    .Cell(c_sagyo & CStr(c_last + 1)).Func("=SUM(D7:" & c_sagyo & CStr(c_last) & ")", "")
                    .Cell(c_koukei & CStr(c_last + 1)).Func("=SUM(E7:" & c_koukei & CStr(c_last) & ")", "")
                End If


                '保存
                .CloseBook(True)

            End With

        Catch ex As Exception
            ' 途中で失敗したブックは保存せずに閉じる (共有の XlsCreator1 に開いたまま残さない)
            Form1.XlsCreator1.CloseBook(False)
            ' Throw without an operand rethrows the same exception with its original stack trace.
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' エクセル作成クラス(予定一覧)
    ''' </summary>
    ''' <param name="a_fnm"></param>
    ''' <param name="dat"></param>
    ''' <remarks></remarks>
    Public Shared Sub Build_Yotei(ByVal a_fnm As String, _
                                  ByVal dat As ArrayList)

        ' Builds the schedule list: one row per element with its date in A and yotei_txt in B.
        ' Column C is headed and bordered but left empty, and no total footer is written.
        Dim sheet_name As String
        Dim user_id As String
        Dim user_name As String

        Dim i As Integer

        Dim c_day As Object
        Dim c_yotei As Object
        Dim c_bikou As Object

        Dim c_last As Integer

        Try

            sheet_name = "予定一覧"
            user_id = "作業者ID： "
            user_name = "作業者名： "

            '------------
            'シート設定
            '------------
            'workbookを準備する
            With Form1.XlsCreator1
                '-ブック作成
                .CreateBook(a_fnm & ".xls", 3, ExcelCreator.xlVersion.VERSION_97_2000)

                '　デフォルトサイズ
                '"縦幅:14.0625"
                '"横幅:8.38"

                .SheetNo = 0
                .SheetName = sheet_name

                'セルの横幅設定
                .Cell("A1").ColWidth = 15
                ' Column B is the widest at 50 so the schedule text has room; each data row is
                ' later raised to height 41.
                .Cell("B1").ColWidth = 50
                .Cell("C1").ColWidth = 15

                '行の高さ設定
                .Cell("A2").RowHeight = 30
                .Cell("A3:A5").RowHeight = 15
                .Cell("A6:A35").RowHeight = 22

                'セルの縦位置(全体設定)
                .Cell("A1:F35").Attr.PosVert = ExcelCreator.xlPosVert.V_SENTER

                'タイトル
                .Cell("A2").Str = Left(Form1.FORM01_YYYYMM, 7) & " " & sheet_name
                .Cell("A2").Attr.FontPoint = 20
                .Cell("A2").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD

                'ユーザー情報

                If dat.Count > 0 Then
                    ' The ID and name are appended to the label text, so with an empty list A3 and
                    ' A4 show only the labels.
                    user_id = user_id & dat(0).user_id
                    user_name = user_name & dat(0).user_name
                End If

                .Cell("A3").Str = user_id
                .Cell("A4").Str = user_name

                .Cell("A3:B4").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD
                .Cell("A3:B3").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A4:B4").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                'テーブルヘッダー
                .Cell("A6").Str = "日付"
                .Cell("B6").Str = "予定"
                .Cell("C6").Str = "備考"

                ' This sheet has three columns, so the header's centring and borders stop at C.
                .Cell("A6:C6").Attr.PosHorz = ExcelCreator.xlPosHorz.H_SCENTER
                .Cell("A6:C6").Attr.LineTop = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6:C6").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                .Cell("A6").Attr.LineLeft = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("B6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("C6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE

                .Cell("A6:F6").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD


                c_day = "A"
                c_yotei = "B"
                c_bikou = "C"
                c_last = 0

                ' No count guard is needed here: with zero elements the loop runs from 0 to -1 and
                ' does nothing.
                For i = 0 To dat.Count - 1
                    c_last = i + 7
                    ' Setting RowHeight on the row's A cell overrides the 22 set for A6:A35, so
                    ' every schedule row is 41 high, including rows past 35.
                    .Cell(c_day & CStr(c_last)).RowHeight = 41

                    .Cell(c_day & CStr(c_last)).Str = dat(i).s_date
                    .Cell(c_yotei & CStr(c_last)).Str = dat(i).yotei_txt

                    .Cell(c_day & CStr(c_last)).Attr.LineLeft = ExcelCreator.xlLineStyle.LS_HAIRLINE
                    .Cell(c_day & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE

                    .Cell(c_yotei & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE

                    .Cell(c_bikou & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE

                    ' Like the header, each row is closed with a left border on A, right borders
                    ' on A to C and a bottom border across A:C.
                    .Cell(c_day & CStr(c_last) & ":" & c_bikou & CStr(c_last)).Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                    'テキスト折り返し
                    .Cell(c_yotei & CStr(c_last)).Attr.PosVert = ExcelCreator.xlPosVert.V_NONE

                Next


                '保存
                .CloseBook(True)

            End With

        Catch ex As Exception
            ' This is the same unsaved close and rethrow as in the time card.
            Form1.XlsCreator1.CloseBook(False)
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' エクセル作成クラス(工数集計)
    ''' </summary>
    ''' <param name="a_fnm"></param>
    ''' <param name="dat"></param>
    ''' <remarks></remarks>
    Public Shared Sub Build_Worktotal(ByVal a_fnm As String, _
                                  ByVal dat As ArrayList)
        ' Builds the work-hour totals: one row per element with pro_name in A and sagyou in B as a
        ' number, then 計 and a SUM of column B. Rows follow list order, and equal names are not
        ' merged here, so any per-task totals have to be computed before the call.
        Dim sheet_name As String
        Dim user_id As String
        Dim user_name As String

        Dim i As Integer

        Dim c_sagyo As Object
        Dim c_koukei As Object
        Dim c_bikou As Object

        Dim c_last As Integer

        Try

            sheet_name = "工数集計"
            user_id = "作業者ID： "
            user_name = "作業者名： "


            '------------
            'シート設定
            '------------
            'workbookを準備する
            With Form1.XlsCreator1
                '-ブック作成
                .CreateBook(a_fnm & ".xls", 3, ExcelCreator.xlVersion.VERSION_97_2000)

                '　デフォルトサイズ
                '"縦幅:14.0625"
                '"横幅:8.38"

                .SheetNo = 0
                .SheetName = sheet_name

                'セルの横幅設定
                .Cell("A1").ColWidth = 30
                .Cell("B1").ColWidth = 10
                .Cell("C1").ColWidth = 40

                '行の高さ設定
                .Cell("A2").RowHeight = 30
                .Cell("A3:A5").RowHeight = 15
                .Cell("A6:A35").RowHeight = 22

                'セルの縦位置(全体設定)
                .Cell("A1:F35").Attr.PosVert = ExcelCreator.xlPosVert.V_SENTER

                'タイトル
                .Cell("A2").Str = Left(Form1.FORM01_YYYYMM, 4) & "年" & CInt(Right(Form1.FORM01_YYYYMM, 2)) & "月 " & sheet_name
                ' The title joins the first four characters of FORM01_YYYYMM, 年, the last two
                ' characters converted by CInt, 月 and the sheet name; a value ending in "03"
                ' prints the month as 3. CInt throws on non-numeric characters, and that exception
                ' goes through the Catch.
                .Cell("A2").Attr.FontPoint = 20
                .Cell("A2").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD

                'ユーザー情報
                If dat.Count > 0 Then
                    user_id = user_id & dat(0).user_id
                    user_name = user_name & dat(0).user_name
                End If

                .Cell("A3").Str = user_id
                .Cell("A4").Str = user_name
                .Cell("A3:B4").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD
                .Cell("A3:B3").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A4:B4").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                'テーブルヘッダー
                .Cell("A6").Str = "作業名"
                .Cell("B6").Str = "工数"
                .Cell("C6").Str = "備考"
                .Cell("A6:C6").Attr.PosHorz = ExcelCreator.xlPosHorz.H_SCENTER
                .Cell("A6:C6").Attr.LineTop = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6:C6").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                .Cell("A6").Attr.LineLeft = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("B6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("C6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE

                .Cell("A6:C6").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD

                c_sagyo = "A"
                c_koukei = "B"
                c_bikou = "C"
                c_last = 0

                If dat.Count > 0 Then
                    For i = 0 To dat.Count - 1
                        c_last = i + 7

                        ' pro_name goes in as text and sagyou as a Double, so the footer SUM can
                        ' add it.
                        .Cell(c_sagyo & CStr(c_last)).Str = dat(i).pro_name
                        .Cell(c_koukei & CStr(c_last)).Double = dat(i).sagyou

                        .Cell(c_sagyo & CStr(c_last)).Attr.LineLeft = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_sagyo & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_koukei & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_bikou & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE

                        ' Only the hours column is right-aligned; task names keep the default
                        ' alignment.
                        .Cell(c_koukei & CStr(c_last)).Attr.PosHorz = ExcelCreator.xlPosHorz.H_RIGHT

                        .Cell(c_sagyo & CStr(c_last) & ":" & c_bikou & CStr(c_last)).Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                    Next

                    'テーブルフッダー
                    .Cell(c_sagyo & CStr(c_last + 1)).Str = "計"

                    ' With two elements the rows are 7 and 8, so row 9 gets 計 in A and =SUM(B7:B8)
                    ' in B.
                    .Cell(c_koukei & CStr(c_last + 1)).Func("=SUM(B7:" & c_koukei & CStr(c_last) & ")", "")
                End If


                '保存
                .CloseBook(True)

            End With

        Catch ex As Exception
            Form1.XlsCreator1.CloseBook(False)
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' エクセル作成クラス(作業一覧)
    ''' </summary>
    ''' <param name="a_fnm"></param>
    ''' <param name="dat"></param>
    ''' <remarks></remarks>
    Public Shared Sub Build_WorkList(ByVal a_fnm As String, _
                                    ByVal dat As ArrayList)

        ' Builds the task list with date, start, end, task, detail and hours for each element.
        ' sagyou is written as a number, which throws for text that is not a number.
        Dim sheet_name As String
        ' The layout and column widths match the weekly report, but rows follow list order with no
        ' grouping: element i goes to row i + 7 and every row repeats its date. Each element must
        ' expose s_date, start_date, end_date, pro_name, main_name, sagyou, user_id and user_name.
        Dim user_id As String
        Dim user_name As String

        Dim i As Integer

        Dim c_day As Object
        Dim c_sin As Object
        Dim c_tai As Object
        Dim c_sagyo As Object
        Dim c_koukei As Object
        Dim c_bikou As Object

        Dim c_last As Integer

        Try

            sheet_name = "作業一覧"
            user_id = "作業者ID： "
            user_name = "作業者名： "


            '------------
            'シート設定
            '------------
            'workbookを準備する
            With Form1.XlsCreator1
                '-ブック作成
                .CreateBook(a_fnm & ".xls", 3, ExcelCreator.xlVersion.VERSION_97_2000)

                '　デフォルトサイズ
                '"縦幅:14.0625"
                '"横幅:8.38"

                .SheetNo = 0
                .SheetName = sheet_name

                'セルの横幅設定
                .Cell("A1").ColWidth = 15
                .Cell("B1").ColWidth = 5
                .Cell("C1").ColWidth = 5
                ' D (30) and E (20) are the wide text columns for task and detail; B, C and F stay
                ' narrow for times and hours.
                .Cell("D1").ColWidth = 30
                .Cell("E1").ColWidth = 20
                .Cell("F1").ColWidth = 5

                '行の高さ設定
                .Cell("A2").RowHeight = 30
                .Cell("A3:A5").RowHeight = 15
                .Cell("A6:A35").RowHeight = 22

                'セルの縦位置(全体設定)
                .Cell("A1:F35").Attr.PosVert = ExcelCreator.xlPosVert.V_SENTER

                'タイトル
                .Cell("A2").Str = Left(Form1.FORM01_YYYYMM, 4) & "年" & CInt(Right(Form1.FORM01_YYYYMM, 2)) & "月 " & sheet_name

                .Cell("A2").Attr.FontPoint = 20
                .Cell("A2").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD

                'ユーザー情報
                If dat.Count > 0 Then
                    user_id = user_id & dat(0).user_id
                    user_name = user_name & dat(0).user_name
                End If

                .Cell("A3").Str = user_id
                .Cell("A4").Str = user_name
                .Cell("A3:B4").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD
                .Cell("A3:B3").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A4:B4").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE


                'テーブルヘッダー
                .Cell("A6").Str = "日付"
                .Cell("B6").Str = "開始"
                .Cell("C6").Str = "終了"
                .Cell("D6").Str = "作業"
                .Cell("E6").Str = "詳細"
                .Cell("F6").Str = "工数"
                .Cell("A6:F6").Attr.PosHorz = ExcelCreator.xlPosHorz.H_SCENTER
                .Cell("A6:F6").Attr.LineTop = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6:F6").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                .Cell("A6").Attr.LineLeft = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("B6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("C6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("D6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("E6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("F6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE

                .Cell("A6:F6").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD


                c_day = "A"
                c_sin = "B"
                c_tai = "C"
                c_sagyo = "D"
                c_koukei = "E"
                c_bikou = "F"
                c_last = 0

                ' Count <> 0 behaves like Count > 0 here, since Count is never negative.
                If dat.Count <> 0 Then
                    For i = 0 To dat.Count - 1
                        c_last = i + 7
                        .Cell(c_day & CStr(c_last)).Str = dat(i).s_date
                        .Cell(c_sin & CStr(c_last)).Str = dat(i).start_date
                        .Cell(c_tai & CStr(c_last)).Str = dat(i).end_date
                        .Cell(c_sagyo & CStr(c_last)).Str = dat(i).pro_name
                        ' The variables keep their time-card names, but here c_koukei is column E
                        ' holding main_name and c_bikou is column F holding the hours.
                        .Cell(c_koukei & CStr(c_last)).Str = dat(i).main_name
                        .Cell(c_bikou & CStr(c_last)).Double = dat(i).sagyou

                        '罫線
                        .Cell(c_day & CStr(c_last)).Attr.LineLeft = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_day & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_sin & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_tai & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_sagyo & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_koukei & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_bikou & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        .Cell(c_day & CStr(c_last) & ":" & c_bikou & CStr(c_last)).Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                    Next

                    'テーブルフッダー
                    .Cell(c_koukei & CStr(c_last + 1)).Str = "計"
                    ' The footer puts 計 in E and sums F from row 7 to c_last; with four elements,
                    ' row 11 gets =SUM(F7:F10).
                    .Cell(c_bikou & CStr(c_last + 1)).Func("=SUM(F7:" & c_bikou & CStr(c_last) & ")", "")
                End If


                '保存
                .CloseBook(True)

            End With

        Catch ex As Exception
            Form1.XlsCreator1.CloseBook(False)
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' エクセル作成クラス(週報)
    ''' </summary>
    ''' <param name="a_fnm"></param>
    ''' <param name="dat"></param>
    ''' <remarks></remarks>
    Public Shared Sub Build_WeekRep(ByVal a_fnm As String, _
                                    ByVal dat As ArrayList, _
                                    ByVal day_d As ArrayList)

        ' Builds the weekly report by grouping dat under the dates in day_d. For each day_d entry
        ' in order, every element whose s_date equals it is written on the next row, and the date
        ' is shown only on the group's first row. Elements matching no entry are left out, an
        ' entry matching nothing adds no row, and an element matching two entries is written
        ' twice.
        Dim sheet_name As String
        Dim user_id As String
        Dim user_name As String

        ' m indexes day_d and n indexes dat; saved_date holds the entry being matched, and cnt
        ' counts the rows written for it.
        Dim m As Integer
        Dim n As Integer
        Dim saved_date As String

        Dim c_day As Object
        Dim c_sin As Object
        Dim c_tai As Object
        Dim c_sagyo As Object
        Dim c_koukei As Object
        Dim c_bikou As Object

        ' Here c_last is the next row to write, not the last row written, so the footer sits on
        ' c_last and sums up to c_last - 1.
        Dim c_last As Integer
        Dim cnt As Integer

        Try

            sheet_name = "週報"
            user_id = "作業者ID： "
            user_name = "作業者名： "

            '------------
            'シート設定
            '------------
            'workbookを準備する
            With Form1.XlsCreator1
                '-ブック作成
                .CreateBook(a_fnm & ".xls", 3, ExcelCreator.xlVersion.VERSION_97_2000)

                '　デフォルトサイズ
                '"縦幅:14.0625"
                '"横幅:8.38"

                .SheetNo = 0
                .SheetName = sheet_name

                'セルの横幅設定
                .Cell("A1").ColWidth = 15
                .Cell("B1").ColWidth = 5
                .Cell("C1").ColWidth = 5
                .Cell("D1").ColWidth = 30
                .Cell("E1").ColWidth = 20
                .Cell("F1").ColWidth = 5

                '行の高さ設定
                .Cell("A2").RowHeight = 30
                .Cell("A3:A5").RowHeight = 15
                .Cell("A6:A35").RowHeight = 22

                'セルの縦位置(全体設定)
                .Cell("A1:F35").Attr.PosVert = ExcelCreator.xlPosVert.V_SENTER

                'タイトル
                If day_d.Count > 0 Then
                    ' The title takes the first ten characters of day_d(0) instead of
                    ' FORM01_YYYYMM; with an empty day_d, A2 gets only its font settings and no
                    ' text.
                    .Cell("A2").Str = Left(day_d(0), 10) & " " & sheet_name
                End If

                .Cell("A2").Attr.FontPoint = 20
                .Cell("A2").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD

                'ユーザー情報
                If dat.Count > 0 Then
                    user_id = user_id & dat(0).user_id
                    user_name = user_name & dat(0).user_name
                End If

                .Cell("A3").Str = user_id
                .Cell("A4").Str = user_name
                .Cell("A3:B4").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD
                .Cell("A3:B3").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A4:B4").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                'テーブルヘッダー
                .Cell("A6").Str = "日付"
                .Cell("B6").Str = "開始"
                .Cell("C6").Str = "終了"
                .Cell("D6").Str = "作業"
                .Cell("E6").Str = "詳細"
                .Cell("F6").Str = "工数"
                .Cell("A6:F6").Attr.PosHorz = ExcelCreator.xlPosHorz.H_SCENTER
                .Cell("A6:F6").Attr.LineTop = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6:F6").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                .Cell("A6").Attr.LineLeft = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("B6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("C6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("D6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("E6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("F6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE

                .Cell("A6:F6").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD


                c_day = "A"
                c_sin = "B"
                c_tai = "C"
                c_sagyo = "D"
                c_koukei = "E"
                c_bikou = "F"
                c_last = 0
                cnt = 0
                m = 0
                saved_date = String.Empty

                ' n is still 0 because the loop below has not run yet, so c_last starts at row 7,
                ' the first data row.
                c_last = n + 7

                ' With an empty dat, neither rows nor footer are written. An empty day_d with a
                ' non-empty dat skips the loop but still writes the footer on row 7.
                If dat.Count > 0 Then

                    For m = 0 To day_d.Count - 1
                        cnt = 0
                        saved_date = day_d(m)
                        For n = 0 To dat.Count - 1
                            ' The match is an exact string comparison of the day_d entry with
                            ' CStr(s_date), so both sides must use the same format; any difference
                            ' in padding or separators leaves the element in no group.
                            If saved_date = CStr(dat(n).s_date) Then
                                ' Only the first row of a group writes the date; later rows get a
                                ' bottom border in A instead. A date with three elements fills
                                ' rows 7 to 9: A7 holds the date, and A8 and A9 get bottom borders
                                ' while A7 does not.
                                If cnt = 0 Then
                                    .Cell(c_day & CStr(c_last)).Str = dat(n).s_date
                                Else
                                    .Cell(c_day & CStr(c_last)).Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE
                                End If

                                .Cell(c_sin & CStr(c_last)).Str = dat(n).start_date
                                .Cell(c_tai & CStr(c_last)).Str = dat(n).end_date
                                .Cell(c_sagyo & CStr(c_last)).Str = dat(n).pro_name
                                .Cell(c_koukei & CStr(c_last)).Str = dat(n).main_name
                                .Cell(c_bikou & CStr(c_last)).Double = dat(n).sagyou

                                '罫線
                                .Cell(c_day & CStr(c_last)).Attr.LineLeft = ExcelCreator.xlLineStyle.LS_HAIRLINE
                                .Cell(c_day & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                                .Cell(c_sin & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                                .Cell(c_tai & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                                .Cell(c_sagyo & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                                .Cell(c_koukei & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                                .Cell(c_bikou & CStr(c_last)).Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                                .Cell(c_bikou & CStr(c_last)).Attr.PosHorz = ExcelCreator.xlPosHorz.H_RIGHT
                                ' The per-row bottom border starts at B, not A, so column A's
                                ' bottom borders come only from the branch above and the
                                ' single-row case after the loop.
                                .Cell(c_sin & CStr(c_last) & ":" & c_bikou & CStr(c_last)).Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                                ' c_last advances only when a row was written, so groups follow
                                ' each other with no blank rows between them.
                                cnt = cnt + 1
                                c_last = c_last + 1
                            End If
                        Next

                        ' A one-row group never reaches the Else branch, so its column A bottom
                        ' border is added here; with cnt = 0 nothing was written and nothing is
                        ' bordered.
                        If cnt = 1 Then
                            .Cell(c_day & CStr(c_last - 1)).Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE
                        End If

                    Next

                    'テーブルフッダー
                    .Cell(c_koukei & CStr(c_last)).Str = "計"
                    ' The footer goes on the first unused row. With five matched rows in rows 7 to
                    ' 11, c_last is 12, 計 is in E12 and F12 holds =SUM(F7:F11).
                    .Cell(c_koukei & CStr(c_last)).Attr.PosHorz = ExcelCreator.xlPosHorz.H_SCENTER
                    .Cell(c_bikou & CStr(c_last)).Func("=SUM(F7:" & c_bikou & CStr(c_last - 1) & ")", "")

                End If


                '保存
                .CloseBook(True)

            End With

        Catch ex As Exception
            Form1.XlsCreator1.CloseBook(False)
            Throw


        End Try

        Exit Sub

    End Sub

    ''' <summary>
    ''' Writes the schedule-list sheet with the same widths, title, labels and header as Build_Yotei
    ''' but no data, taking only a file name. The output depends only on a_fnm and FORM01_YYYYMM.
    ''' </summary>
    Public Shared Sub Build_Test(ByVal a_fnm As String)

        Dim sheet_name As String

        Dim c_day As Object
        Dim c_yotei As Object
        Dim c_bikou As Object

        Dim c_last As Integer

        Try

            sheet_name = "予定一覧"


            '------------
            'シート設定
            '------------
            'workbookを準備する
            With Form1.XlsCreator1
                '-ブック作成
                .CreateBook(a_fnm & ".xls", 3, ExcelCreator.xlVersion.VERSION_97_2000)

                '　デフォルトサイズ
                '"縦幅:14.0625"
                '"横幅:8.38"

                .SheetNo = 0
                .SheetName = sheet_name

                'セルの横幅設定
                .Cell("A1").ColWidth = 15
                .Cell("B1").ColWidth = 50
                .Cell("C1").ColWidth = 15

                '行の高さ設定
                .Cell("A2").RowHeight = 30
                .Cell("A3:A5").RowHeight = 15
                .Cell("A6:A35").RowHeight = 22

                'セルの縦位置(全体設定)
                .Cell("A1:F35").Attr.PosVert = ExcelCreator.xlPosVert.V_SENTER

                'タイトル
                .Cell("A2").Str = Left(Form1.FORM01_YYYYMM, 4) & "年" & CInt(Right(Form1.FORM01_YYYYMM, 2)) & "月 " & sheet_name

                .Cell("A2").Attr.FontPoint = 20
                .Cell("A2").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD

                'ユーザー情報

                .Cell("A3").Str = "作業者ID： "
                ' The labels carry nothing appended, because no element list is passed in.
                .Cell("A4").Str = "作業者名： "
                .Cell("A3:B4").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD
                .Cell("A3:B3").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A4:B4").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                'テーブルヘッダー
                .Cell("A6").Str = "日付"
                .Cell("B6").Str = "予定"
                .Cell("C6").Str = "備考"

                .Cell("A6:C6").Attr.PosHorz = ExcelCreator.xlPosHorz.H_SCENTER
                .Cell("A6:C6").Attr.LineTop = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6:C6").Attr.LineBottom = ExcelCreator.xlLineStyle.LS_HAIRLINE

                .Cell("A6").Attr.LineLeft = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("A6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("B6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE
                .Cell("C6").Attr.LineRight = ExcelCreator.xlLineStyle.LS_HAIRLINE

                .Cell("A6:F6").Attr.FontStyle = ExcelCreator.xlFontStyle.BOLD

                c_day = "A"
                c_yotei = "B"
                c_bikou = "C"
                ' No data rows follow, so row 6 is the last row with content when the book is
                ' saved.
                c_last = 0


                '保存
                .CloseBook(True)

            End With

        Catch ex As Exception
            Throw

        End Try

    End Sub

End Class
