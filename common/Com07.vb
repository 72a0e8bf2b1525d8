''' <summary>端数処理</summary>
Public Module Com07

    ''' <summary>端数処理の区分。値は FKDef.genmKngHsuFl と同じ（呼出側が互いに変換する）。</summary>
    Public Enum Com07_RoundKbn
        ''' <summary>切捨</summary>
        Down = FKDef.genmKngHsuFl.Down
        ''' <summary>切上</summary>
        Up = FKDef.genmKngHsuFl.Up
        ''' <summary>四捨五入</summary>
        UpDown = FKDef.genmKngHsuFl.UpDown
    End Enum

    ''' <summary>
    ''' PI_Value を小数 PI_Keta 桁に丸める。丸めは絶対値に対して行い、符号を戻す（-2.341 の切上は -2.35、
    ''' 切捨は -2.34、四捨五入は 5 を 0 から遠い方へ）。SQL の ROUND と同じ結果になる。
    ''' PI_Option は呼出側の区別（明細金額の計算では True）で、丸めの結果は変わらない。
    ''' </summary>
    Public Function COM07_RoundDecimal(ByVal PI_Value As Decimal, ByVal PI_Keta As Integer,
                                       ByVal PI_Kbn As Com07_RoundKbn, ByVal PI_Option As Boolean) As Decimal
        ' scale is 10 raised to |PI_Keta|. A negative PI_Keta uses the reciprocal, so rounding
        ' lands on tens, hundreds and so on. Example: Keta -1 turns 1234 into 123.4, which rounds
        ' to 123 and gives 1230.
        Dim scale As Decimal = 1D
        For i As Integer = 1 To Math.Abs(PI_Keta)
            scale *= 10D
        Next
        If PI_Keta < 0 Then scale = 1D / scale

        ' Rounding the absolute value makes negative numbers mirror positive ones instead of
        ' moving toward minus infinity.
        Dim work As Decimal = Math.Abs(PI_Value) * scale
        Select Case PI_Kbn
            Case Com07_RoundKbn.Down
                work = Decimal.Truncate(work)
            Case Com07_RoundKbn.Up
                work = Decimal.Ceiling(work)
            Case Else
                ' On a non-negative value, Floor(x + 0.5) rounds halves up. Once the sign is
                ' restored, this rounds halves away from zero. Example: 2.345 with Keta 2 gives
                ' 234.5 + 0.5 = 235, so the result is 2.35, and -2.345 gives -2.35.
                work = Decimal.Floor(work + 0.5D)
        End Select
        ' Math.Sign of zero is 0, so a zero input always returns 0.
        Return Math.Sign(PI_Value) * work / scale
    End Function

End Module
