' Builds an Excel report from server data when the form is opened from a link. Load reads the
' link's parameters and offers a save dialog whose default name depends on the report type.
' Exec_Proc then posts the user id and month to the endpoint for that type. It passes the response
' text to a Class2 parser and hands the shared DAT_JSON list to the matching cls_excel builder;
' type 5 also gets DAT_JSON_Day. Cancelling the first dialog closes the form. A failed fetch
' leaves it open, so the button can rerun the export with the same parameters.
Imports System.ComponentModel


Public Class Form1

    Public Structure kimu_dat
        Dim id As String
        Dim s_date As String
        Dim kyukei As String
        Dim sagyou As String
        Dim start_date As String
        Dim end_date As String
        Dim yotei_txt As String
        Dim user_id As String
        Dim user_name As String
    End Structure

    Public Structure work_dat
        Dim id As String
        Dim s_date As String
        Dim pro_name As String
        Dim main_name As String
        Dim sagyou As String
        Dim user_id As String
        Dim user_name As String
        Dim start_date As String
        Dim end_date As String
    End Structure

    Public Structure wt_dat
        Dim id As String
        Dim pro_name As String
        Dim sagyou As String
        Dim user_id As String
        Dim user_name As String
    End Structure
#Region "サーバアドレス等"
    Public Const SERVER_IP As String = "127.0.0.1"
    Dim SERVER_URL_Kimu As String = "/plan/php/YE002.php"
    Dim SERVER_URL_Yotei As String = "/plan/php/YE001.php"
    Dim SERVER_URL_WorkTotal As String = "/print/ktdat"
    Dim SERVER_URL_Work As String = "/print/workdat"
    Dim SERVER_URL_Week As String = "/print/weekdat"
#End Region

#Region "引数取得"

    Private Const PAGE_TITLE As String = "印刷"
    ''' <summary>
    ''' These are public, so other classes can reach them. Exec_Proc clears both before every fetch,
    ''' and DAT_JSON_Day reaches a builder only for type 5.
    ''' </summary>
    Public DAT_JSON As New ArrayList
    Public DAT_JSON_Day As New ArrayList

#End Region

#Region "メンバー変数"
    ''FORM01にわたされる変数
    Public FORM01_TYPE As String = String.Empty
    ''' <summary>
    ''' Sent to the server unchanged as the yyyymm form field. It is not parsed or checked here.
    ''' </summary>
    Public FORM01_YYYYMM As String = String.Empty
    Public FORM01_USER_ID As String = String.Empty
    Public FORM01_SV_IP As String = String.Empty
#End Region

    ''' <summary>
    ''' Set_DirProc and Exec_Proc rethrow their exceptions, so any failure during the first export
    ''' ends here. It is shown as the full exception text, and the form stays open.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Text = PAGE_TITLE

            ''GET データを取得
            Dim paramret As Object = GetQueryStringParameters()

            '' typ/type = 1:勤怠連携
            '' typ/type = 2:予定連携 
            ''
            FORM01_TYPE = paramret(0)
            ' Indexes match the slots filled by GetQueryStringParameters: 0 typ, 2 uid, 3
            ' yyyymm, 4 svip. Slot 1 (mode) is not read here. A parameter missing from the link
            ' leaves its field Nothing.
            FORM01_USER_ID = paramret(2)
            FORM01_YYYYMM = paramret(3)
            FORM01_SV_IP = paramret(4)

            ''初期表示
            Set_DirProc(FORM01_TYPE)


        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' ディレクトリ選択画面を表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Set_DirProc(ByVal a_typ As String)
        ' No branch matches when typ is missing or outside 1 to 5, so this stays empty and the
        ' dialog opens with no suggested name.
        Dim shortnm As String = String.Empty

        Try

            '' typ/type = 1:勤怠連携
            '' typ/type = 2:予定連携 
            '' typ/type = 3:WT/ID集計　　　　(work_total_json)
            '' typ/type = 4:業務別集計　　　　(work_date_json)
            '' typ/type = 5:担当者別担当月報　(week_user_json)
            ''
            If a_typ = "1" Then
                ' The format gives the date as eight digits, an underscore, then a six-digit
                ' 24-hour time. Files from the same type therefore sort by creation time, and two
                ' runs in the same second propose the same name.
                shortnm = "kintai_" & DateTime.Now.ToString("yyyyMMdd_HHmmss")
            ElseIf a_typ = "2" Then
                shortnm = "yotei_" & DateTime.Now.ToString("yyyyMMdd_HHmmss")
            ElseIf a_typ = "3" Then
                shortnm = "wt_" & DateTime.Now.ToString("yyyyMMdd_HHmmss")
            ElseIf a_typ = "4" Then
                shortnm = "work_" & DateTime.Now.ToString("yyyyMMdd_HHmmss")
            ElseIf a_typ = "5" Then
                shortnm = "week_" & DateTime.Now.ToString("yyyyMMdd_HHmmss")
            End If

            SaveFileDialog1.FileName = shortnm
            ' Choosing OK stores the path and starts the export straight away. Cancel closes the
            ' form before anything is fetched.
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txt_BackDir.Text = SaveFileDialog1.FileName
                Call Exec_Proc()
            Else
                Me.Close()
            End If

        Catch ex As Exception
            ' Rethrows to Form1_Load, which shows the message.
            Throw
        End Try
    End Sub


    Private Sub Exec_Proc()

        Dim wstr As String = String.Empty
        Dim Cls2 As New Class2
        Dim ServerURL_yotei As String = String.Empty
        Dim ServerURL_yyyymm As String = String.Empty

        Try


#Region "勤怠連携の場合"
            ' DAT_JSON and DAT_JSON_Day are passed to the Excel builder, so clearing them first
            ' drops rows left from an earlier run.
            DAT_JSON.Clear()
            DAT_JSON_Day.Clear()
            ''勤怠連携の場合
            If FORM01_TYPE = "1" Then

                ServerURL_yyyymm = "http://" & FORM01_SV_IP & SERVER_URL_Kimu
                ' The same Send_yoteiCmd call serves all five types; only the URL differs. Its
                ' result is the UTF-8 response body, and network or HTTP errors surface as
                ' exceptions rather than as an empty string.
                wstr = Send_yoteiCmd(FORM01_USER_ID, FORM01_YYYYMM, ServerURL_yyyymm)

                ' An empty response body is treated as a failed fetch: no Excel file is built, and the
                ' form stays open so that the path can be checked and [印刷] pressed again.
                If wstr = "" Then
                    MsgBox("印刷データの取得に失敗しました。")
                    Exit Sub
                Else
                    ''Jsonの変換
                    Cls2.Get_JsonStr(wstr)


                    ''excel作成
                    cls_excel.Build_Excel(txt_BackDir.Text, DAT_JSON)

                End If
#End Region

#Region "予定連携の場合"
                ' 予定の場合 
            ElseIf FORM01_TYPE = "2" Then 'yotei

                ' Only types 1 and 2 call the PHP scripts. Types 3 to 5 use the paths under
                ' /print.
                ServerURL_yotei = "http://" & FORM01_SV_IP & SERVER_URL_Yotei
                wstr = Send_yoteiCmd(FORM01_USER_ID, FORM01_YYYYMM, ServerURL_yotei)

                If wstr = "" Then
                    MsgBox("印刷データの取得に失敗しました。")
                    Exit Sub
                Else
                    ''Jsonの変換
                    Call Cls2.Get_JsonYotei(wstr)

                    ''excel作成
                    cls_excel.Build_Yotei(txt_BackDir.Text, DAT_JSON)

                End If
#End Region

#Region "工数集計の場合"
            ElseIf FORM01_TYPE = "3" Then

                ServerURL_yyyymm = "http://" & FORM01_SV_IP & SERVER_URL_WorkTotal
                wstr = Send_yoteiCmd(FORM01_USER_ID, FORM01_YYYYMM, ServerURL_yyyymm)

                If wstr = "" Then
                    MsgBox("印刷データの取得に失敗しました。")
                    Exit Sub
                Else
                    ''Jsonの変換
                    Call Cls2.Get_JsonWorkTotal(wstr)

                    ''excel作成
                    cls_excel.Build_Worktotal(txt_BackDir.Text, DAT_JSON)

                End If
#End Region

#Region "作業一覧の場合"
            ElseIf FORM01_TYPE = "4" Then

                ServerURL_yyyymm = "http://" & FORM01_SV_IP & SERVER_URL_Work
                wstr = Send_yoteiCmd(FORM01_USER_ID, FORM01_YYYYMM, ServerURL_yyyymm)

                If wstr = "" Then
                    MsgBox("印刷データの取得に失敗しました。")
                    Exit Sub
                Else
                    ''Jsonの変換
                    Call Cls2.Get_JsonWork(wstr)

                    ''excel作成
                    cls_excel.Build_WorkList(txt_BackDir.Text, DAT_JSON)

                End If
#End Region

#Region "週報の場合"
            ElseIf FORM01_TYPE = "5" Then

                ' This is the only branch whose builder receives both DAT_JSON and DAT_JSON_Day.
                ServerURL_yyyymm = "http://" & FORM01_SV_IP & SERVER_URL_Week
                wstr = Send_yoteiCmd(FORM01_USER_ID, FORM01_YYYYMM, ServerURL_yyyymm)

                If wstr = "" Then
                    MsgBox("印刷データの取得に失敗しました。")
                    Exit Sub
                Else
                    ''Jsonの変換
                    Call Cls2.Get_JsonWeek(wstr)

                    ''excel作成
                    cls_excel.Build_WeekRep(txt_BackDir.Text, DAT_JSON, DAT_JSON_Day)

                End If
            Else
                ' typ が 1～5 以外 (無い場合も) は何も取得も出力もしない
                MsgBox("印刷データの取得に失敗しました。")
                Exit Sub
            End If
#End Region


            ' Reached after a save path was chosen and a file was written for typ 1 to 5.
            MsgBox(txt_BackDir.Text & " を出力しました。")
            ' The form closes only after a successful write. Every failure branch leaves through
            ' Exit Sub above, so the form stays open for another try.
            Me.Close()
        Catch ex As Exception
            ' Rethrows to the caller: Set_DirProc on the first run, btn_Exec_Click afterwards.
            Throw
        End Try


    End Sub
    ''' <summary>
    ''' Reruns the whole fetch and export with the link's original parameters. It writes to whatever
    ''' path txt_BackDir holds now, which btn_save or the user may have changed.
    ''' </summary>
    Private Sub btn_Exec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Exec.Click
        Try
            Call Exec_Proc()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only replaces the target path and does not start an export. The dialog still proposes the
    ''' last chosen file name.
    ''' </summary>
    Private Sub btn_save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_save.Click
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txt_BackDir.Text = SaveFileDialog1.FileName
        End If
    End Sub


    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk

    End Sub
    ''' <summary>
    ''' Closing here skips any export that has not been run.
    ''' </summary>
    Private Sub btn_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_close.Click
        Me.Close()
    End Sub
End Class
