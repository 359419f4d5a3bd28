Imports System
Imports System.Text

Module mdl_http
    Function Send_yoteiCmd(ByVal a_uid As String, ByVal a_yyyymm As String, ByVal a_url As String) As String

        Try
            ''/* POSTするデータ */
            Dim qs As New System.Collections.Specialized.NameValueCollection()
            qs.Add("uid", a_uid)
            qs.Add("yyyymm", a_yyyymm)

            Dim resData As Byte()
            Using wc As New System.Net.WebClient()
                ' Sends uid and yyyymm as a form-encoded POST. Network and HTTP errors propagate to
                ' the caller, and the web client is released either way.
                resData = wc.UploadValues(a_url, qs)
            End Using

            ''/* サーバーから送られてきたデータを文字列として取得 */
            Dim resDataStr As String = System.Text.Encoding.UTF8.GetString(resData)
            System.Console.WriteLine(resDataStr)
            Send_yoteiCmd = resDataStr

        Catch ex As Exception
            Throw
        End Try

    End Function

End Module
