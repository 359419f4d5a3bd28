' ExcelCreator 部品の代わり (stand-in): cls_excel と Form1.Designer が呼ぶメンバーだけを持ち、
' NPOI 2.4.1 で本物の .xls (Excel 97-2000) を書く。同じ書式のセルは一つのスタイルを共有する。
Imports System.ComponentModel
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace ExcelCreator

    Public Enum xlVersion
        VERSION_97_2000
    End Enum

    Public Enum xlPosVert
        V_NONE
        V_SENTER
    End Enum

    Public Enum xlPosHorz
        H_SCENTER
        H_RIGHT
    End Enum

    Public Enum xlFontStyle
        BOLD
    End Enum

    Public Enum xlLineStyle
        LS_HAIRLINE
    End Enum

    ''' <summary>
    ''' セル一つの書式
    ''' </summary>
    Friend Structure CellLook
        Public FontPoint As Double
        Public Bold As Boolean
        Public Vert As VerticalAlignment?
        Public Horz As HorizontalAlignment
        Public Wrap As Boolean
        Public LineTop As BorderStyle
        Public LineBottom As BorderStyle
        Public LineLeft As BorderStyle
        Public LineRight As BorderStyle

        Public Function Key() As String
            Return String.Join("|", FontPoint, Bold, Vert, Horz, Wrap, LineTop, LineBottom, LineLeft, LineRight)
        End Function
    End Structure

    Public Class XlsCreator
        Inherits Component

        Private m_book As HSSFWorkbook
        Private m_path As String
        Private ReadOnly m_looks As New Dictionary(Of ICell, CellLook)
        Private ReadOnly m_styles As New Dictionary(Of String, ICellStyle)

        Public Sub New(ByVal a_container As IContainer)
            a_container.Add(Me)
        End Sub

        Public Property DoubleMode As Boolean

        Public Sub CreateBook(ByVal a_fnm As String, ByVal a_sheets As Integer, ByVal a_ver As xlVersion)
            m_book = New HSSFWorkbook()
            For i As Integer = 1 To a_sheets
                m_book.CreateSheet("Sheet" & i)
            Next
            m_path = a_fnm
            SheetNo = 0
            m_looks.Clear()
            m_styles.Clear()
        End Sub

        Public Property SheetNo As Integer

        Public WriteOnly Property SheetName As String
            Set(ByVal value As String)
                m_book.SetSheetName(SheetNo, value)
            End Set
        End Property

        Public Function Cell(ByVal a_range As String) As CellRange
            Return New CellRange(Me, CellRangeAddress.ValueOf(a_range))
        End Function

        Public Sub CloseBook(ByVal a_save As Boolean)
            If a_save Then
                Using fs As New FileStream(m_path, FileMode.Create)
                    m_book.Write(fs)
                End Using
            End If
            m_book = Nothing
        End Sub

        Friend ReadOnly Property Sheet As ISheet
            Get
                Return m_book.GetSheetAt(SheetNo)
            End Get
        End Property

        Friend Function Get_Cell(ByVal a_row As Integer, ByVal a_col As Integer) As ICell
            Dim row As IRow = If(Sheet.GetRow(a_row), Sheet.CreateRow(a_row))
            Return If(row.GetCell(a_col), row.CreateCell(a_col))
        End Function

        ''' <summary>
        ''' セルの書式を変えて、同じ書式のスタイルを当てる (無ければ作る)
        ''' </summary>
        Friend Sub Change_Look(ByVal a_cell As ICell, ByVal a_change As Func(Of CellLook, CellLook))
            Dim look As CellLook
            m_looks.TryGetValue(a_cell, look)
            look = a_change(look)
            m_looks(a_cell) = look

            Dim style As ICellStyle = Nothing
            If Not m_styles.TryGetValue(look.Key(), style) Then
                style = m_book.CreateCellStyle()
                If look.FontPoint > 0 OrElse look.Bold Then
                    Dim font As IFont = m_book.CreateFont()
                    If look.FontPoint > 0 Then font.FontHeightInPoints = look.FontPoint
                    If look.Bold Then font.Boldweight = CShort(FontBoldWeight.Bold)
                    style.SetFont(font)
                End If
                If look.Vert.HasValue Then style.VerticalAlignment = look.Vert.Value
                style.Alignment = look.Horz
                style.WrapText = look.Wrap
                style.BorderTop = look.LineTop
                style.BorderBottom = look.LineBottom
                style.BorderLeft = look.LineLeft
                style.BorderRight = look.LineRight
                m_styles.Add(look.Key(), style)
            End If
            a_cell.CellStyle = style
        End Sub

    End Class

    ''' <summary>
    ''' Cell("A3:D3") の範囲。設定は範囲の各セルに当たる
    ''' </summary>
    Public Class CellRange

        Private ReadOnly m_xls As XlsCreator
        Private ReadOnly m_range As CellRangeAddress

        Friend Sub New(ByVal a_xls As XlsCreator, ByVal a_range As CellRangeAddress)
            m_xls = a_xls
            m_range = a_range
        End Sub

        Friend Sub Each_Cell(ByVal a_action As Action(Of ICell))
            For r As Integer = m_range.FirstRow To m_range.LastRow
                For c As Integer = m_range.FirstColumn To m_range.LastColumn
                    a_action(m_xls.Get_Cell(r, c))
                Next
            Next
        End Sub

        Friend Sub Change_Look(ByVal a_change As Func(Of CellLook, CellLook))
            Each_Cell(Sub(cell) m_xls.Change_Look(cell, a_change))
        End Sub

        Public WriteOnly Property ColWidth As Double
            Set(ByVal value As Double)
                For c As Integer = m_range.FirstColumn To m_range.LastColumn
                    m_xls.Sheet.SetColumnWidth(c, CInt(value * 256))
                Next
            End Set
        End Property

        Public WriteOnly Property RowHeight As Double
            Set(ByVal value As Double)
                For r As Integer = m_range.FirstRow To m_range.LastRow
                    m_xls.Get_Cell(r, m_range.FirstColumn).Row.HeightInPoints = CSng(value)
                Next
            End Set
        End Property

        Public WriteOnly Property Str As String
            Set(ByVal value As String)
                Each_Cell(Sub(cell) cell.SetCellValue(value))
            End Set
        End Property

        Public WriteOnly Property [Double] As Double
            Set(ByVal value As Double)
                Each_Cell(Sub(cell) cell.SetCellValue(value))
            End Set
        End Property

        ''' <summary>
        ''' 式を書く。値は Excel が開くときに計算する
        ''' </summary>
        Public Sub Func(ByVal a_formula As String, ByVal a_value As Object)
            Each_Cell(Sub(cell) cell.SetCellFormula(a_formula.TrimStart("="c)))
        End Sub

        Public ReadOnly Property Attr As CellAttr
            Get
                Return New CellAttr(Me)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Cell(...).Attr: 範囲の書式
    ''' </summary>
    Public Class CellAttr

        Private ReadOnly m_range As CellRange

        Friend Sub New(ByVal a_range As CellRange)
            m_range = a_range
        End Sub

        Public WriteOnly Property FontPoint As Double
            Set(ByVal value As Double)
                m_range.Change_Look(Function(l) As CellLook
                                        l.FontPoint = value
                                        Return l
                                    End Function)
            End Set
        End Property

        Public WriteOnly Property FontStyle As xlFontStyle
            Set(ByVal value As xlFontStyle)
                m_range.Change_Look(Function(l) As CellLook
                                        l.Bold = (value = xlFontStyle.BOLD)
                                        Return l
                                    End Function)
            End Set
        End Property

        ''' <summary>
        ''' V_SENTER は上下中央。V_NONE は位置を決めず、呼び出し側の言う通り折り返す
        ''' </summary>
        Public WriteOnly Property PosVert As xlPosVert
            Set(ByVal value As xlPosVert)
                m_range.Change_Look(Function(l) As CellLook
                                        l.Vert = If(value = xlPosVert.V_SENTER, VerticalAlignment.Center, CType(Nothing, VerticalAlignment?))
                                        l.Wrap = (value = xlPosVert.V_NONE)
                                        Return l
                                    End Function)
            End Set
        End Property

        Public WriteOnly Property PosHorz As xlPosHorz
            Set(ByVal value As xlPosHorz)
                m_range.Change_Look(Function(l) As CellLook
                                        l.Horz = If(value = xlPosHorz.H_RIGHT, HorizontalAlignment.Right, HorizontalAlignment.Center)
                                        Return l
                                    End Function)
            End Set
        End Property

        Public WriteOnly Property LineTop As xlLineStyle
            Set(ByVal value As xlLineStyle)
                m_range.Change_Look(Function(l) As CellLook
                                        l.LineTop = BorderStyle.Hair
                                        Return l
                                    End Function)
            End Set
        End Property

        Public WriteOnly Property LineBottom As xlLineStyle
            Set(ByVal value As xlLineStyle)
                m_range.Change_Look(Function(l) As CellLook
                                        l.LineBottom = BorderStyle.Hair
                                        Return l
                                    End Function)
            End Set
        End Property

        Public WriteOnly Property LineLeft As xlLineStyle
            Set(ByVal value As xlLineStyle)
                m_range.Change_Look(Function(l) As CellLook
                                        l.LineLeft = BorderStyle.Hair
                                        Return l
                                    End Function)
            End Set
        End Property

        Public WriteOnly Property LineRight As xlLineStyle
            Set(ByVal value As xlLineStyle)
                m_range.Change_Look(Function(l) As CellLook
                                        l.LineRight = BorderStyle.Hair
                                        Return l
                                    End Function)
            End Set
        End Property

    End Class

End Namespace
