Imports Newtonsoft.Json

''' <summary>
''' サーバから受け取った Json を Form1 の構造体の行に変換するクラス
''' </summary>
Public Class Class2

    ''' <summary>
    ''' 勤怠 (kimu_dat の配列) を Form1.DAT_JSON に追加
    ''' </summary>
    Public Sub Get_JsonStr(ByVal a_json As String)
        Try
            Add_Rows(Of Form1.kimu_dat)(a_json, Form1.DAT_JSON)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 予定 (kimu_dat の配列) を Form1.DAT_JSON に追加
    ''' </summary>
    Public Sub Get_JsonYotei_02(ByVal a_json As String)
        Try
            Add_Rows(Of Form1.kimu_dat)(a_json, Form1.DAT_JSON)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub Add_Rows(Of T)(ByVal a_json As String, ByVal a_list As ArrayList)
        a_list.AddRange(JsonConvert.DeserializeObject(Of List(Of T))(a_json))
    End Sub

End Class
