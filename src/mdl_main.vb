Imports System.Deployment.Application
Imports System.Web
Imports System.Math
Imports ExcelCreator

Module mdl_main
    ''' <summary>
    ''' typ:1/勤怠 typ:2/予定
    '''  
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetQueryStringParameters() As String()

        Dim ReturnDic As New Dictionary(Of String, String)
        ' Slots 0 to 5 hold typ, mode, uid, yyyymm and svip; slot 5 is never filled. Outside a
        ' ClickOnce network deployment every slot stays Nothing.
        Dim argVal(5) As String

        '配置されたかどうか判断
        If ApplicationDeployment.IsNetworkDeployed Then
            'QueryStringを取得
            Dim uri As Uri = New Uri(AppDomain.CurrentDomain.SetupInformation.ActivationArguments.ActivationData(0))
            Dim qs As String
            ' Uri.Query keeps the leading "?", so the first key arrives as "?typ". typ is picked
            ' up only when it comes first.
            qs = uri.Query

            Dim pairStr As String
            Dim pairs() As String = Nothing
            Dim pair() As String = Nothing

            '"&"で分割してキーと値の組
            pairs = qs.Split("&"c)
            ' Values are not URL-decoded, and a value containing "=" is cut at that sign.
            For Each pairStr In pairs


                'キーと値に分割
                pair = pairStr.Split("="c)
                'すでにキーが登録済みかを確認
                If pair.Length > 1 AndAlso ReturnDic.ContainsKey(pair(0)) = False Then
                    ' On a duplicate key the first occurrence wins. A pair without "=" (or a link
                    ' without a query string) is skipped and leaves its slot Nothing.
                    ReturnDic.Add(pair(0), pair(1))

                    'キーがtypかを比較
                    If pair(0) = "?typ" Then
                        If pair(1) <> "" Then
                            argVal(0) = pair(1)
                        End If
                    End If
                    'キーがmodeかを比較
                    If pair(0) = "mode" Then
                        If pair(1) <> "" Then
                            argVal(1) = pair(1)
                        End If
                    End If

                    'キーがuidかを比較
                    If pair(0) = "uid" Then
                        If pair(1) <> "" Then
                            argVal(2) = pair(1)
                        End If
                    End If
                    'キーがyyyymmかを比較
                    If pair(0) = "yyyymm" Then
                        If pair(1) <> "" Then
                            argVal(3) = pair(1)
                        End If
                    End If
                    'キーがsvipかを比較
                    If pair(0) = "svip" Then
                        If pair(1) <> "" Then
                            argVal(4) = pair(1)
                        End If
                    End If
                End If

            Next
        End If

        Return argVal

    End Function
    ''' <summary>
    ''' decimalの値を切り捨てて、整数で返します.
    ''' </summary>
    ''' <param name="value">非負の10進数.</param>
    ''' <param name="position">切り捨てる小数点の位置.</param>
    ''' <returns>位置positionを切り捨てた10進数.</returns>
    ''' <remarks>
    ''' 例) 1.4142135623730951d -> 1.4d
    '''     314159265.358979d -> 314000000d
    ''' </remarks>
    Public Function com_Truncate(ByVal value As Decimal, ByVal position As Integer) As Decimal
        ' ^ returns Double, so the power is turned back into Decimal and the arithmetic stays
        ' exact: with position 2, 0.29 becomes 29, not 28.999…. Truncate rounds toward zero.
        Return Truncate(value * CDec(10 ^ position)) / CDec(10 ^ position)
    End Function

End Module
