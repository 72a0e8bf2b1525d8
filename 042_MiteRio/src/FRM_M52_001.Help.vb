' Shows context help for the item master settings grid. ShowSetumei picks a fixed Japanese
' description by the focused column number and writes it into lblSetumei, replacing whatever the
' label held before. Several texts are built at call time from the MaxLength of the matching edit
' box, so the limits they state follow those controls rather than being typed into the strings.
' The label is the only state the method changes.
Option Explicit On

Partial Public Class FRM_M52_001
    Inherits MiteRio.FRM_COM01_001

#Region "●設定ヘルプ"
    ''' <summary>
    ''' 設定画面のヘルプを表示します
    ''' </summary>
    Private Sub ShowSetumei(ByVal PI_Row As Integer, ByVal PI_Col As Integer)

        'フォーカスがあたっている項目によって表示するヘルプを変える
        Select Case PI_Col
            ' Column numbers are grid positions. A field that spans several cells, such as 13 and
            ' 14 or 19 to 24, lists every one of its cells, so any of them shows the same text.
            Case 2
                lblSetumei.Text = "【削除】この行を削除する場合はチェックをつけてください"

            Case 3
                ' The code limit is read from txtCd.MaxLength on each call, so a MaxLength of 10
                ' produces a message ending in a 10-character limit.
                lblSetumei.Text = "【ｺｰﾄﾞ】新規登録時のみ半角英数字記号" & txtCd.MaxLength & "文字まで指定できます。登録後の変更はできません"

            Case 4
                ' The / operator divides as Double. A MaxLength of 40 therefore shows 20
                ' full-width and 40 half-width characters, which treats a full-width character as
                ' two half-width units.
                lblSetumei.Text = "【品名】必須入力です。全角" & txtNm1.MaxLength / 2 & "文字、半角" & txtNm1.MaxLength & "文字まで指定できます"

            Case 5
                ' The bracketed heading is not fixed text. It is read from FK01.gstrKIKAKU_TITLE
                ' each time focus arrives here, so the shown title follows that value.
                lblSetumei.Text = "【" & FK01.gstrKIKAKU_TITLE & "】全角" & txtNm2.MaxLength / 2 & "文字、半角" & txtNm2.MaxLength & "文字まで指定できます"

            Case 6
                lblSetumei.Text = "【カナ】全角" & txtKm.MaxLength / 2 & "文字、半角" & txtKm.MaxLength & "文字まで指定できます"

            Case 7
                lblSetumei.Text = "【略名】全角" & txtRm.MaxLength / 2 & "文字、半角" & txtRm.MaxLength & "文字まで指定できます"

            Case 8
                lblSetumei.Text = "【単位】全角" & txtTaniNm.MaxLength / 2 & "文字、半角" & txtTaniNm.MaxLength & "文字まで指定できます"

            Case 10
                lblSetumei.Text = "【事業所】事業所を指定すると検索の絞込みに利用できます。帳票によっては事業所ごとに出力・集計されます"

            Case 12
                lblSetumei.Text = "【在庫管理要否】この商品を在庫管理する場合は「必要」を選択してください"

            Case 13, 14
                lblSetumei.Text = "【倉庫】商品の主倉庫です。伝票入力時に初期設定されます。在庫管理が必要な場合は必須入力です"

            Case 16
                lblSetumei.Text = "【ﾛｯﾄ区分】ﾛｯﾄ商品を指定すると、入力画面でﾛｯﾄNoの指定が必須になります"

            Case 18
                lblSetumei.Text = "【ロット商品の売上原単価】売上入力画面の売上原単価を数量単価にするか重量単価にするか選択します"

            Case 19, 20, 21, 22, 23, 24
                ' Six grid cells, 19 through 24, share this one text.
                lblSetumei.Text = "【商品分類】必須入力です。帳票によっては商品分類ごとに出力・集計されます"

            Case 31
                lblSetumei.Text = "【諸経費区分】未払金管理を行う場合に発注伝票、仕入伝票で伝区が「諸経費」の場合に使用できる商品を登録します。ONにすると借方科目を指定できます。伝票で使用された後は変更できません"

            Case 32, 33, 34
                lblSetumei.Text = "【借方科目】諸経費区分がONの場合に指定できます。直接入力するか、会計ソフトに登録されている借方科目を参照画面より選択できます"

            Case 35
                lblSetumei.Text = "【補助科目使用】諸経費区分がONの場合に使用できます。ONにすると借方科目の補助科目を指定できます"

            Case 36, 37, 38
                lblSetumei.Text = "【補助科目】補助科目「使用する」ONの場合に指定できます。直接入力するか、会計ソフトに登録されている補助科目を参照画面より選択できます"

            Case 40
                lblSetumei.Text = "【課税区分売上】商品の売上時の税率を設定している課税区分を設定します"

            Case 42
                lblSetumei.Text = "【課税区分仕入】商品の仕入時の税率を設定している課税区分を設定します"

            ' Five cells, 43 through 47, share one text, so their help does not show which of them
            ' is focused.
            Case 43, 44, 45, 46, 47
                lblSetumei.Text = "【商品区分】半角1文字を指定できます。検索に利用できます"

            ' Cases 62 to 65 come before 49 in the source. No number appears in two Case clauses,
            ' so the order of the clauses does not change which text is chosen.
            Case 62
                lblSetumei.Text = "【単位重量】商品１つあたりの重量です"

            Case 63
                lblSetumei.Text = "【重量単位】重量の単位です"

            Case 64
                lblSetumei.Text = "【標準入数】商品１ケースあたりの入数です"

            Case 65
                lblSetumei.Text = "【ケース単位】ケースの単位です"

            Case 49
                lblSetumei.Text = "【金額端数区分】金額の端数処理方法をリストから選択してください"

            Case 51
                lblSetumei.Text = "【掛率使用要否】得意先マスタ、仕入先マスタの単価掛率を使用リストから選択してください"

            Case 53
                lblSetumei.Text = "【棚卸評価法】在庫金額の計算方法をリストから選択してください"

            Case 55
                lblSetumei.Text = "【売上原価計算法】売上原価の計算方法をリストから選択してください"

            Case 57
                lblSetumei.Text = "【売上単価区分】受注・売上時に初期設定される単価区分をリストから選択してください"

            Case 58, 59
                lblSetumei.Text = "【得意先】この商品の主得意先です。検索に利用できます"

            Case 60, 61
                lblSetumei.Text = "【仕入先】この商品の主仕入先です。検索に利用できます"

            Case 66
                lblSetumei.Text = "【標準原価単価】売上原価計算法で標準原価を選択していると初期設定されます。棚卸評価法で標準原価を選択していると採用されます"

            Case 67
                lblSetumei.Text = "【標準原価ｹｰｽ単価】売上原価計算法で標準原価を選択していると初期設定されます。棚卸評価法で標準原価を選択していると採用されます"

            Case 68
                lblSetumei.Text = "【標準原価重量単価】売上原価計算法で標準原価を選択していると初期設定されます。棚卸評価法で標準原価を選択していると採用されます"

            Case 69, 70
                lblSetumei.Text = "【標準売上単価】得意先マスタ、仕入先マスタで単価種類に標準売上単価を指定している場合初期設定されます"

            Case 71, 72
                lblSetumei.Text = "【標準売上ｹｰｽ単価】得意先マスタ、仕入先マスタで単価種類に標準売上単価を指定している場合初期設定されるｹｰｽ単価です"

            Case 73, 74
                lblSetumei.Text = "【標準売上重量単価】得意先マスタ、仕入先マスタで単価種類に標準売上単価を指定している場合初期設定される重量単価です"

            Case 75, 76
                lblSetumei.Text = "【売上単価１】得意先マスタで単価種類に売上単価１を指定している場合初期設定されます"

            Case 77, 78
                lblSetumei.Text = "【売上単価２】得意先マスタで単価種類に売上単価２を指定している場合初期設定されます"

            Case 79, 80
                lblSetumei.Text = "【売上単価３】得意先マスタで単価種類に売上単価３を指定している場合初期設定されます"

            Case 81, 82
                lblSetumei.Text = "【売上単価４】得意先マスタで単価種類に売上単価４を指定している場合初期設定されます"

            Case 83, 84
                lblSetumei.Text = "【売上重量単価１】得意先マスタで単価種類に売上単価１を指定している場合初期設定される重量単価です"

            Case 85, 86
                lblSetumei.Text = "【売上重量単価２】得意先マスタで単価種類に売上単価２を指定している場合初期設定される重量単価です"

            Case 87, 88
                lblSetumei.Text = "【売上重量単価３】得意先マスタで単価種類に売上単価３を指定している場合初期設定される重量単価です"

            Case 89, 90
                lblSetumei.Text = "【売上重量単価４】得意先マスタで単価種類に売上単価４を指定している場合初期設定される重量単価です"

            Case 91, 92
                lblSetumei.Text = "【標準仕入単価】仕入先マスタで単価種類に標準仕入単価を指定している場合初期設定されます"

            Case 93
                lblSetumei.Text = "【在庫単価】棚卸評価法で在庫単価を選択していると採用されます"

            Case 94
                ' Each of the three remark columns reads its own box (txtBikou, txtBikou2 and
                ' txtBikou3). Their stated limits can differ even though the heading is the same.
                lblSetumei.Text = "【備考】全角" & txtBikou.MaxLength / 2 & "文字、半角" & txtBikou.MaxLength & "文字まで指定できます"

            Case 95
                lblSetumei.Text = "【備考】全角" & txtBikou2.MaxLength / 2 & "文字、半角" & txtBikou2.MaxLength & "文字まで指定できます"

            Case 96
                lblSetumei.Text = "【備考】全角" & txtBikou3.MaxLength / 2 & "文字、半角" & txtBikou3.MaxLength & "文字まで指定できます"

            Case 97, 98
                lblSetumei.Text = "【使用区分】「使用しない」にすると伝票入力時や検索時に表示されません"

            Case 99
                lblSetumei.Text = "【完成品/ｾｯﾄ品】構成品登録で完成品またはｾｯﾄ品として登録されている場合は表示されます。商品登録では変更できません"

            Case 100
                ' Columns 100 to 103 describe stored record values such as timestamps and
                ' counters, so their texts are fixed and use no control lengths.
                lblSetumei.Text = "【登録日時】登録日時です"

            Case 101
                lblSetumei.Text = "【更新日時】最終更新日時です"

            Case 102
                lblSetumei.Text = "【登録担当者】このデータを登録した担当者のコードです"

            Case 103
                lblSetumei.Text = "【更新回数】更新された回数です"

            ' A column with no clause, such as 9, 11, 17 or 25 to 30, lands here. The label is
            ' then emptied, so help from the previously focused cell does not stay on screen.
            Case Else
                lblSetumei.Text = ""

        End Select

    End Sub

#End Region

End Class
