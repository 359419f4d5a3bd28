' 印刷サーバの代わり (stand-in): svip の指す印刷サーバに代わり、127.0.0.1 の引数のポートで
' uid と yyyymm の POST に、data.json から選んだその利用者と月の Json を返す。
' 使い方: mono server.exe PORT
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web
Imports Newtonsoft.Json.Linq

Module Server

    Private m_data As JObject

    Sub Main(ByVal args As String())
        m_data = JObject.Parse(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.json")))

        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & args(0))

        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim form = HttpUtility.ParseQueryString(New StreamReader(ctx.Request.InputStream).ReadToEnd())
            Dim body As Byte() = Encoding.UTF8.GetBytes(Answer(ctx.Request.Url.AbsolutePath, form("uid"), form("yyyymm")))
            Console.WriteLine(ctx.Request.Url.AbsolutePath & " uid=" & form("uid") & " yyyymm=" & form("yyyymm") & ": " & body.Length & " bytes")
            ctx.Response.ContentType = "application/json; charset=utf-8"
            ctx.Response.OutputStream.Write(body, 0, body.Length)
            ctx.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' パスごとの答え。その利用者と月の記録が無いときは空
    ''' </summary>
    Function Answer(ByVal a_path As String, ByVal a_uid As String, ByVal a_yyyymm As String) As String
        Dim rows As JToken() = Select_Rows(If(a_path.StartsWith("/plan/"), "kimu", "work"), a_uid, a_yyyymm)
        If rows.Length = 0 Then Return ""

        Select Case a_path
            Case "/plan/php/YE002.php", "/plan/php/YE001.php", "/print/workdat"
                Return New JArray(rows).ToString()
            Case "/print/ktdat"
                ' pro_name ごとに工数を合計
                Return New JArray(rows.GroupBy(Function(r) CStr(r("pro_name"))).Select(
                    Function(g, i) New JObject(
                        New JProperty("id", CStr(i + 1)),
                        New JProperty("pro_name", g.Key),
                        New JProperty("sagyou", g.Sum(Function(r) r.Value(Of Decimal)("sagyou")).ToString(CultureInfo.InvariantCulture)),
                        New JProperty("user_id", a_uid),
                        New JProperty("user_name", g.First()("user_name"))))).ToString()
            Case "/print/weekdat"
                ' 月のすべての日付と、その月の作業
                Dim first As Date = Date.ParseExact(a_yyyymm, "yyyy-MM", CultureInfo.InvariantCulture)
                Dim days = Enumerable.Range(0, Date.DaysInMonth(first.Year, first.Month)).Select(Function(d) first.AddDays(d).ToString("yyyy-MM-dd"))
                Return New JObject(New JProperty("day", New JArray(days)), New JProperty("data", New JArray(rows))).ToString()
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' data.json の a_kind の記録のうち、a_uid のもので s_date が a_yyyymm で始まるもの
    ''' </summary>
    Function Select_Rows(ByVal a_kind As String, ByVal a_uid As String, ByVal a_yyyymm As String) As JToken()
        Return m_data(a_kind).Where(Function(r) CStr(r("user_id")) = a_uid AndAlso CStr(r("s_date")).StartsWith(a_yyyymm & "")).ToArray()
    End Function

End Module
