Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

''' <summary>
''' Json を Exec_Proc と同じく Class2 から cls_excel に通し、書かれた .xls を読み返す
''' </summary>
Module Sheet

    ''' <summary>
    ''' Gives the My.Forms default instance of Form1, which holds the month and the two lists that
    ''' Build resets.
    ''' </summary>
    Public ReadOnly Property Form As telriRex.Form1
        Get
            Return telriRex.My.MyProject.Forms.Form1
        End Get
    End Property

    ''' <summary>
    ''' a_yyyymm の月で a_build を呼び、書かれたシートを返す。a_build は拡張子なしのパスをとる
    ''' </summary>
    Public Function Build(ByVal a_yyyymm As String, ByVal a_build As Action(Of String)) As ISheet
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
        Form.FORM01_YYYYMM = a_yyyymm
        ' Class2 appends with AddRange, so without these clears rows left by an earlier test would
        ' be added to this test's sheet.
        Form.DAT_JSON.Clear()
        Form.DAT_JSON_Day.Clear()
        a_build(path)
        Using fs As New FileStream(path & ".xls", FileMode.Open)
            ' HSSFWorkbook reads the whole stream in its constructor, so the sheet stays usable
            ' after the file is closed. Only the first sheet is checked.
            Return New HSSFWorkbook(fs).GetSheetAt(0)
        End Using
    End Function

    ''' <summary>
    ''' セルの表示値 (式は式の文字列)。無いセルは Nothing
    ''' </summary>
    Public Function Text(ByVal a_sheet As ISheet, ByVal a_ref As String) As String
        Dim ref As New CellReference(a_ref)
        Dim row As IRow = a_sheet.GetRow(ref.Row)
        Dim cell As ICell = If(row Is Nothing, Nothing, row.GetCell(ref.Col))
        If cell Is Nothing Then Return Nothing
        ' With no formula evaluator, DataFormatter gives a formula cell's text, such as
        ' "SUM(D7:D8)", instead of its result.
        Return New DataFormatter().FormatCellValue(cell)
    End Function

    ''' <summary>
    ''' a_first 行目から下で値のある最後の行 (1 から)。無ければ a_first - 1
    ''' </summary>
    Public Function Last_Row(ByVal a_sheet As ISheet, ByVal a_first As Integer) As Integer
        Dim last As Integer = a_first - 1
        ' Row indexes are 0-based. The scan starts at index a_first - 1 (row a_first), and last =
        ' r + 1 converts back, so a sum at index 9 gives 10. Rows whose cells are all blank do not
        ' count.
        For r As Integer = a_first - 1 To a_sheet.LastRowNum
            Dim row As IRow = a_sheet.GetRow(r)
            If row IsNot Nothing AndAlso row.Cells.Any(Function(c) c.CellType <> CellType.Blank) Then last = r + 1
        Next
        Return last
    End Function

End Module
