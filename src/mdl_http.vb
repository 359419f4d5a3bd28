Imports System
Imports System.Text

Module mdl_http
    Function Send_yoteiCmd(ByVal a_did As String, ByVal a_yyyy As String, ByVal a_url As String) As String

        Try
            Dim serverURLStr As String = a_url
            ''/* POSTするデータ */
            Dim qs As New System.Collections.Specialized.NameValueCollection()
            qs.Add("uid", a_did)
            qs.Add("yyyymm", a_yyyy)

            Dim resData As Byte()
            Using wc As New System.Net.WebClient()
                ' Sends uid and yyyymm as a form-encoded POST. Network and HTTP errors propagate to
                ' the caller, and the web client is released either way.
                resData = wc.UploadValues(serverURLStr, qs)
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
