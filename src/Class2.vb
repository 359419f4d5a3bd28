Imports Newtonsoft.Json.Linq

''' <summary>
''' サーバから受け取った Json を Form1 の構造体の行に変換するクラス
''' </summary>
Public Class Class2

    ''' <summary>
    ''' 勤怠 (kimu_dat の配列) を Form1.DAT_JSON に追加
    ''' </summary>
    Public Sub Get_JsonStr(ByVal a_json As String)
        Try
            Add_Rows(Of Form1.kimu_dat)(JToken.Parse(a_json), Form1.DAT_JSON)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 予定 (kimu_dat の配列) を Form1.DAT_JSON に追加
    ''' </summary>
    Public Sub Get_JsonYotei(ByVal a_json As String)
        Try
            Add_Rows(Of Form1.kimu_dat)(JToken.Parse(a_json), Form1.DAT_JSON)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 工数集計 (wt_dat の配列) を Form1.DAT_JSON に追加
    ''' </summary>
    Public Sub Get_JsonWorkTotal(ByVal a_json As String)
        Try
            Add_Rows(Of Form1.wt_dat)(JToken.Parse(a_json), Form1.DAT_JSON)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 作業一覧 (work_dat の配列) を Form1.DAT_JSON に追加
    ''' </summary>
    Public Sub Get_JsonWork(ByVal a_json As String)
        Try
            Add_Rows(Of Form1.work_dat)(JToken.Parse(a_json), Form1.DAT_JSON)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 週報 ({"day": 月の日付, "data": work_dat の配列}) を Form1.DAT_JSON_Day と Form1.DAT_JSON に追加
    ''' </summary>
    Public Sub Get_JsonWeek(ByVal a_json As String)
        Try
            Dim week As JToken = JToken.Parse(a_json)
            Add_Rows(Of String)(week("day"), Form1.DAT_JSON_Day)
            Add_Rows(Of Form1.work_dat)(week("data"), Form1.DAT_JSON)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub Add_Rows(Of T)(ByVal a_json As JToken, ByVal a_list As ArrayList)
        a_list.AddRange(a_json.ToObject(Of List(Of T))())
    End Sub

End Class
