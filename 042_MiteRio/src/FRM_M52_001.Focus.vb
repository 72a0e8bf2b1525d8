' Supplies the explanatory text shown in lblSetumei whenever a control on this form receives
' focus. Two Enter handlers split the work: txtCd_Enter covers the item-detail input controls and
' passes a per-control number to ShowSetumei, while btnF5_Enter covers the list-search controls
' and function-key buttons and writes fixed strings straight into the label. Both choose the text
' by the focused control's Name, so the Handles lists and the Case strings must be kept in step
' when controls are added or renamed. Option Strict Off allows late binding and implicit narrowing
' conversions in this file.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports GrapeCity.Win.Editors
Imports GrapeCity.Win.ElementGrid

Partial Public Class FRM_M52_001
    Inherits FRM_COM01_001

    ''' <summary>
    ''' One handler serves the Enter event of every detail-entry control listed, and the sender
    ''' tells which one gained focus. Listed controls without a matching Case fall to Case Else and
    ''' leave the label empty. These include the cboHinSyuCd combo boxes, txtLeadTime, txtHatuLotto
    ''' and txtTukaCd.
    ''' </summary>
    Private Sub txtCd_Enter(sender As Object, e As EventArgs) _
        Handles txtNm1.Enter, txtKm.Enter, txtRm.Enter, txtNm2.Enter,
        txtSoukoCd.Enter, txtCd.Enter, txtHinBnrCd1.Enter, txtHinKbn5.Enter,
        txtHinKbn4.Enter, txtHinKbn3.Enter, txtHinKbn2.Enter, txtHinKbn1.Enter,
        txtLeadTime.Enter, txtHiriSur.Enter, cboKazeiUricd.Enter,
        cboHinSyuCdJyu.Enter, cboHinSyuCdSir.Enter, cboHinSyuCdHtu.Enter,
        cboKazeiSircd.Enter, cboHinSyuCdUri.Enter, cboKngHsuFl.Enter,
        cboHinSyuCdNsk.Enter, cboKakerituYouhi.Enter, cboZaikoYouhi.Enter,
        cboTanaHou.Enter, cboTankaFl.Enter, cboGenkaHou.Enter,
        txtHgenTnkNuki.Enter, txtHsirCaseTnkKomi.Enter, txtHsirTnkKomi.Enter,
        txtUriTnk4_Komi.Enter, txtUriTnk3_Komi.Enter, txtUriTnk2_Komi.Enter,
        txtUriTnk1_Komi.Enter, txtHuriCaseTnkKomi.Enter, txtHuriTnkKomi.Enter,
        txtHsirCaseTnkNuki.Enter, txtHsirTnkNuki.Enter, txtUriTnk4_Nuki.Enter,
        txtUriTnk3_Nuki.Enter, txtUriTnk2_Nuki.Enter, txtUriTnk1_Nuki.Enter,
        txtHuriCaseTnkNuki.Enter, txtHuriTnkNuki.Enter, txtHgenCaseTnkNuki.Enter,
        txtSirskCd.Enter, txtTokskCd.Enter, txtTaniJur.Enter, cboJigyou.Enter,
        cboTaniNm.Enter, cboJurTaniNm.Enter, radSiyoOn.Enter, radSiyoOff.Enter,
        txtHatuLotto.Enter, txtHinBnrCd3.Enter, txtHinBnrCd2.Enter,
        cboHinSyuCdPrd.Enter, txtHinBnrCd6.Enter, txtHinBnrCd5.Enter,
        txtHinBnrCd4.Enter, txtBikou.Enter, txtTukaCd.Enter,
        radLotFl_Normal.Enter, radLotFl_Lot.Enter, radJurHissuFl_NotNeed.Enter,
        radJurHissuFl_Need.Enter, txtZaikoCaseTnkNuki.Enter, txtZaikoTnkNuki.Enter,
        cboCaseTaniNm.Enter, txtJurUriTnk4_Komi.Enter, txtJurUriTnk3_Komi.Enter,
        txtJurUriTnk2_Komi.Enter, txtJurUriTnk1_Komi.Enter, txtJurUriTnk4_Nuki.Enter,
        txtJurUriTnk3_Nuki.Enter, txtJurUriTnk2_Nuki.Enter, txtJurUriTnk1_Nuki.Enter,
        txtJurHsirTnkKomi.Enter, txtJurHuriTnkKomi.Enter, txtJurHsirTnkNuki.Enter,
        txtJurHuriTnkNuki.Enter, txtJurHgenTnkNuki.Enter, txtBugyoKariHjo.Enter,
        txtYayoiKariHjo.Enter, txtBugyoKariKmk.Enter, txtYayoiKariKmk.Enter,
        chkKariHjoFl.Enter, txtDaijinKariKmk.Enter, txtDaijinKariHjo.Enter,
        chkSyokeihiFl.Enter, txtBikou3.Enter, txtBikou2.Enter

        ' The cast assumes sender is a Control, which holds for every event in the Handles clause.
        ' Matching is on the designer Name string, so renaming a control without updating its Case
        ' silently sends it to Case Else.
        Select Case CType(sender, Control).Name

            Case "txtCd"
                ' The first argument is 0 in every call here. The second selects the text for the
                ' control, and grouped controls share one number, e.g. both radLotFl buttons pass
                ' 16.
                ShowSetumei(0, 3)
            Case "txtNm1"
                ShowSetumei(0, 4)
                ' Each time txtNm1 gains focus, the GrapeCity IME component is told to send the
                ' reading of what is typed into txtNm1 to txtKm, so txtKm fills in as the name is
                ' entered.
                ImeComp.SetReadingStringOutput(txtNm1, New ReadingStringOutput(Me.txtKm))
            Case "txtNm2"
                ShowSetumei(0, 5)
            Case "txtKm"
                ShowSetumei(0, 6)
            Case "txtRm"
                ShowSetumei(0, 7)
            Case "cboTaniNm"
                ShowSetumei(0, 8)
            Case "cboJigyou"
                ShowSetumei(0, 10)
            Case "cboZaikoYouhi"
                ShowSetumei(0, 12)
            Case "txtSoukoCd"
                ShowSetumei(0, 13)
            Case "radLotFl_Normal", "radLotFl_Lot"
                ShowSetumei(0, 16)
            Case "radJurHissuFl_NotNeed", "radJurHissuFl_Need"
                ShowSetumei(0, 18)
            Case "txtHinBnrCd1"
                ShowSetumei(0, 19)
            Case "txtHinBnrCd2"
                ShowSetumei(0, 21)
            Case "txtHinBnrCd3"
                ShowSetumei(0, 23)
            Case "txtHinBnrCd4"
                ShowSetumei(0, 25)
            Case "txtHinBnrCd5"
                ShowSetumei(0, 27)
            Case "txtHinBnrCd6"
                ShowSetumei(0, 29)
            Case "chkSyokeihiFl"
                ShowSetumei(0, 31)
            Case "txtBugyoKariKmk"
                ShowSetumei(0, 32)
            Case "txtYayoiKariKmk"
                ShowSetumei(0, 33)
            Case "txtDaijinKariKmk"
                ShowSetumei(0, 34)
            Case "chkKariHjoFl"
                ShowSetumei(0, 35)
            Case "txtBugyoKariHjo"
                ShowSetumei(0, 36)
            Case "txtYayoiKariHjo"
                ShowSetumei(0, 37)
            Case "txtDaijinKariHjo"
                ShowSetumei(0, 38)
            Case "cboKazeiUricd"
                ShowSetumei(0, 40)
            Case "cboKazeiSircd"
                ShowSetumei(0, 42)
            ' All five txtHinKbn boxes show the same text.
            Case "txtHinKbn1", "txtHinKbn2", "txtHinKbn3", "txtHinKbn4", "txtHinKbn5"
                ShowSetumei(0, 43)
            Case "radSiyoOn", "radSiyoOff"
                ShowSetumei(0, 98)
            Case "txtTaniJur"
                ShowSetumei(0, 62)
            Case "cboJurTaniNm"
                ShowSetumei(0, 63)
            Case "txtHiriSur"
                ShowSetumei(0, 64)
            Case "cboCaseTaniNm"
                ShowSetumei(0, 65)
            Case "txtTokskCd"
                ShowSetumei(0, 58)
            Case "txtSirskCd"
                ShowSetumei(0, 60)
            Case "cboKngHsuFl"
                ShowSetumei(0, 49)
            Case "cboKakerituYouhi"
                ShowSetumei(0, 51)
            Case "cboTanaHou"
                ShowSetumei(0, 53)
            Case "cboGenkaHou"
                ShowSetumei(0, 55)
            Case "cboTankaFl"
                ShowSetumei(0, 57)
            Case "txtHgenTnkNuki"
                ShowSetumei(0, 66)
            Case "txtHgenCaseTnkNuki"
                ShowSetumei(0, 67)
            Case "txtJurHgenTnkNuki", "txtJurHgenTnkKomi"
                ShowSetumei(0, 68)
            Case "txtHuriTnkNuki", "txtHuriTnkKomi"
                ShowSetumei(0, 69)
            Case "txtHuriCaseTnkNuki", "txtHuriCaseTnkKomi"
                ShowSetumei(0, 71)
            Case "txtJurHuriTnkNuki", "txtJurHuriTnkKomi"
                ShowSetumei(0, 73)
            ' Each _Nuki/_Komi pair shares one number. The Jur-prefixed price series uses its own
            ' numbers (83 to 89), which are interleaved here with the plain series (75 to 81), so
            ' the Case order does not follow the numbering.
            Case "txtUriTnk1_Nuki", "txtUriTnk1_Komi"
                ShowSetumei(0, 75)
            Case "txtJurUriTnk1_Nuki", "txtJurUriTnk1_Komi"
                ShowSetumei(0, 83)
            Case "txtUriTnk2_Nuki", "txtUriTnk2_Komi"
                ShowSetumei(0, 77)
            Case "txtJurUriTnk2_Nuki", "txtJurUriTnk2_Komi"
                ShowSetumei(0, 85)
            Case "txtUriTnk3_Nuki", "txtUriTnk3_Komi"
                ShowSetumei(0, 79)
            Case "txtJurUriTnk3_Nuki", "txtJurUriTnk3_Komi"
                ShowSetumei(0, 87)
            Case "txtUriTnk4_Nuki", "txtUriTnk4_Komi"
                ShowSetumei(0, 81)
            Case "txtJurUriTnk4_Nuki", "txtJurUriTnk4_Komi"
                ShowSetumei(0, 89)
            Case "txtHsirTnkNuki", "txtHsirTnkKomi"
                ShowSetumei(0, 91)
            Case "txtZaikoTnkNuki", "txtZaikoTnkKomi"
                ShowSetumei(0, 93)
            Case "txtBikou"
                ShowSetumei(0, 94)
            Case "txtBikou2"
                ShowSetumei(0, 95)
            Case "txtBikou3"
                ShowSetumei(0, 96)
            ' Clearing here stops the previous control's text from lingering when focus moves to a
            ' control that has no explanation of its own.
            Case Else
                lblSetumei.Text = ""
        End Select
    End Sub

    ''' <summary>
    ''' Handles the list-search controls and the F5 to F12 function buttons with literal strings
    ''' instead of ShowSetumei numbers. The strings describe the save, cancel, delete, output, copy
    ''' and close actions and the search filters.
    ''' </summary>
    Private Sub btnF5_Enter(sender As Object, e As EventArgs) _
        Handles txtJoken.Enter, btnHyoji.Enter, cboItiranJigyou.Enter,
        radSearchKm.Enter, radSearchNm.Enter, radSearchCd.Enter,
        btnF5.Enter, btnF6.Enter, btnF7.Enter, btnF8.Enter,
        btnF9.Enter, btnF10.Enter, btnF11.Enter, btnF12.Enter

        ' This uses the same Name-based dispatch as txtCd_Enter, so a renamed control would drop
        ' through to Case Else.
        Select Case CType(sender, Control).Name
            Case "btnF5"
                Me.lblSetumei.Text = "【登録】入力内容を保存します"
            Case "btnF6"
                Me.lblSetumei.Text = "【取消】入力内容を破棄して初期表示に戻ります"
            Case "btnF7"
                ' btnF7 gets an empty description, the same result as Case Else.
                Me.lblSetumei.Text = ""
            Case "btnF8"
                ' The text is built from btnF8's current caption, inserted twice, so it matches
                ' whatever caption the button carries when it gains focus. With caption X the
                ' label reads 【X】表示方法をXに変更します.
                Me.lblSetumei.Text = "【" + Me.btnF8.Text + "】表示方法を" + Me.btnF8.Text + "に変更します"
            Case "btnF9"
                Me.lblSetumei.Text = "【削除】表示中の商品を削除します"
            Case "btnF10"
                Me.lblSetumei.Text = "【印刷、出力】商品の印刷、エクセル出力、テキスト出力します"
            Case "btnF11"
                Me.lblSetumei.Text = "【複写】現在選択中の商品を新規商品に複写します"
            Case "btnF12"
                Me.lblSetumei.Text = "【終了】入力/変更内容を破棄してこの画面を終了します"
            Case "cboItiranJigyou"
                Me.lblSetumei.Text = "【事業所】指定した事業所で絞り込みます"
            Case "radSearchCd"
                Me.lblSetumei.Text = "【コード】コードを指定して絞り込みます。あいまい検索します"
            Case "radSearchNm"
                Me.lblSetumei.Text = "【名称】名称を指定して絞り込みます。名称１と２をあいまい検索します"
            Case "radSearchKm"
                Me.lblSetumei.Text = "【カナ】カナを指定して絞り込みます。あいまい検索します"
            Case "txtJoken"
                Me.lblSetumei.Text = "【絞込条件】絞り込む文字を入力してください"
            Case "btnHyoji"
                Me.lblSetumei.Text = "【表示】クリックすると指定した条件で一覧表示します"
            ' Every control in the Handles clause has its own Case, so this branch is reached only
            ' if a control's Name no longer matches its Case string.
            Case Else
                Me.lblSetumei.Text = ""
        End Select
    End Sub

End Class
