Option Explicit On

''' <summary>
''' 納品書の起動と、画面が共有する条件（m_Joken）。納品書の一覧・印刷画面 FRM_DL11_001 はここにないので、
''' 起動はその画面と同じように条件（共有設定は運用設定から）を用意して「詳細設定」（FRM_DL11_002）と
''' 「納品書の種類」（FRM_DL11_003）を開き、返ってきた条件と種類を表示する。
''' </summary>
Module MDL_DL11_Main

    Public Const C_MSGBOX_TITLE As String = "納品書"
    Public Const C_PG_ID As String = "DL11"

    ''' <summary>
    ''' One shared copy of the conditions. OpenDialogs rebuilds it on each run, ReadUnyo_Kyoyu lays
    ''' the saved shared settings over it, and JokenText and the final message read it after the
    ''' dialogs close.
    ''' </summary>
    Public m_Joken As Joken

    ''' <summary>小数部が 0 のときの印字（右詰め、0 を印字、空白）</summary>
    Public Enum enmInjiDecimalZero
        ''' <summary>
        ''' Members are 0, 1 and 2 in this order, and ReadUnyo_Kyoyu turns a stored number straight
        ''' into a member, so a stored "1" means Zero. Reordering them would change what saved
        ''' settings mean.
        ''' </summary>
        Nasi
        Zero
        Space
    End Enum

    ''' <summary>マークの条件（全て、マークあり、マークなし）</summary>
    Public Enum enmMark
        All
        MarkOn
        MarkOff
    End Enum

    ''' <summary>納品書の条件。共有設定（小数・商品コード・品名２・区分記載・登録番号）は運用設定に保存する。</summary>
    Public Structure Joken
        Public NhnPrnFl As FKDef.genmNhnPrnFl
        Public SurInjiDecZero As enmInjiDecimalZero
        Public JurInjiDecZero As enmInjiDecimalZero
        Public TankaInjiDecZero As enmInjiDecimalZero
        Public InjiHinCd As Boolean
        Public InjiHinNm2 As Boolean
        ''' <summary>
        ''' These lower-case names must stay exactly as written in C_KYOYU_KEYS, because
        ''' ReadUnyo_Kyoyu finds each field with GetField using the key as given, and that lookup
        ''' matches case.
        ''' </summary>
        Public injiKubunKisai As Boolean
        Public injiTaxInvoiceNo As Boolean
        Public DenYmdFr As String
        Public DenYmdTo As String
        Public JyuNoFr As String
        Public JyuNoTo As String
        Public TokskNm_Like As String
        Public NounyuCd As String
        Public NounyuNm_Like As String
        Public JigyouCd As String
        Public BukaCd As String
        Public TanCd As String
        Public Tekiyou_Like As String
        Public TokskTno_Like As String
        Public HinCd As String
        Public HinNm_Like As String
        Public Kenmei_Like As String
        Public Bikou_Like As String
        Public Mark As enmMark
        Public Inpman As String
        Public printAtesaki As Boolean
        Public printKin As Boolean
        Public printDenYmd As Boolean
        Public TokskNhnPrn As Boolean
        Public SortTokskCd As Boolean
        Public SokudenPreviewOn As Boolean

        ''' <summary>文字の条件を空にする（他は既定値）</summary>
        Public Sub Initialize()
            ' Only the String fields are touched. The enums and Booleans keep their values, which
            ' are 0 and False right after New Joken.
            DenYmdFr = "" : DenYmdTo = "" : JyuNoFr = "" : JyuNoTo = ""
            TokskNm_Like = "" : NounyuCd = "" : NounyuNm_Like = "" : JigyouCd = "" : BukaCd = "" : TanCd = ""
            Tekiyou_Like = "" : TokskTno_Like = "" : HinCd = "" : HinNm_Like = "" : Kenmei_Like = "" : Bikou_Like = ""
            Inpman = ""
        End Sub
    End Structure

    ''' <summary>共有設定の運用設定キー（Joken の項目名）。PG_ID DL11、担当者なし（全員で共有）。</summary>
    Public ReadOnly C_KYOYU_KEYS() As String = {"SurInjiDecZero", "JurInjiDecZero", "TankaInjiDecZero", "InjiHinCd", "InjiHinNm2", "injiKubunKisai", "injiTaxInvoiceNo"}

    <STAThread()>
    Sub Main()
        ' Unlike the other programs, the form factory is Nothing and OpenDialogs is handed to
        ' PgStart instead.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Nothing, AddressOf OpenDialogs)
    End Sub

    ''' <summary>
    ''' 納品書画面の代わり：条件を用意し、詳細設定と納品書の種類を開いて、返ってきたものを表示する。
    ''' 0、または -255（PO_ErrMsg）。
    ''' </summary>
    Function OpenDialogs(ByRef PO_ErrMsg As String) As Integer
        ' Each run starts from a fresh structure, so nothing from an earlier run survives. The
        ' saved shared settings are then laid over the defaults, and a read failure stops before
        ' any dialog opens.
        m_Joken = New Joken
        m_Joken.Initialize()
        If ReadUnyo_Kyoyu(PO_ErrMsg) < 0 Then Return -255

        Using frm As New FRM_DL11_002
            ' Checked before ShowDialog: a dialog that is already Abort after construction ends
            ' the run with 0 and no message, and Using still disposes it.
            If frm.DialogResult = DialogResult.Abort Then Return 0
            Dim ret As DialogResult = frm.ShowDialog()
            Dim printer As String = ""
            ' Read after the dialog has closed, so the message shows the printer name the ini
            ' holds at that moment.
            Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, "FRM_DL11_001", "ZenkaiPrinterName", printer)
            MessageBox.Show(frm.Text & "：" & If(ret = DialogResult.OK, "OK", "キャンセル") & vbCrLf & vbCrLf &
                            JokenText() & "プリンタ = " & printer, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Using

        Using frm As New FRM_DL11_003
            If frm.DialogResult = DialogResult.Abort Then Return 0
            frm.ShowDialog()
            ' Only WithSeq is reported as the invoice type; every other NhnPrnFl value is reported
            ' as the sales-slip type.
            MessageBox.Show("納品書の種類：" & If(m_Joken.NhnPrnFl = FKDef.genmNhnPrnFl.WithSeq, "請求書タイプ", "売上伝票タイプ"),
                            C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Using
        Return 0
    End Function

    ''' <summary>m_Joken の項目を１行ずつ「項目名 = 値」で</summary>
    Function JokenText() As String
        Dim sb As New System.Text.StringBuilder
        ' Reflection walks the public fields, so a field added to Joken appears here without
        ' change. Convert.ToString gives enum names and True/False, e.g. "SurInjiDecZero = Zero".
        For Each fld As Reflection.FieldInfo In GetType(Joken).GetFields()
            sb.AppendLine(fld.Name & " = " & Convert.ToString(fld.GetValue(m_Joken)))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' 共有設定を運用設定から m_Joken に読む（行のない設定はそのまま）。0、または -255（PO_ErrMsg）。
    ''' </summary>
    Function ReadUnyo_Kyoyu(ByRef PO_ErrMsg As String) As Integer
        ' FieldInfo.SetValue on a structure needs a boxed copy it can change. Setting on m_Joken
        ' directly would change a temporary box and be lost, so the box is copied back at the end;
        ' an early Return -255 discards everything read so far.
        Dim boxed As ValueType = m_Joken
        For Each key As String In C_KYOYU_KEYS
            Dim val As String = "", b1 As String = "", b2 As String = "", b3 As String = ""
            ' Shared settings are stored under this program id with an empty staff code; the last
            ' three outputs are not used.
            Dim ret As Integer = FK01.FK01_GetUnyoInfoOne(C_PG_ID, "", key, val, PO_ErrMsg, b1, b2, b3)
            If ret < 0 Then Return -255
            ' A positive result or a non-numeric value skips only that key and leaves the field at
            ' its default. Booleans become True only for a stored 1.
            If ret <> 0 OrElse Not IsNumeric(val) Then Continue For
            Dim fld As Reflection.FieldInfo = GetType(Joken).GetField(key)
            If fld.FieldType Is GetType(Boolean) Then
                fld.SetValue(boxed, CInt(val) = 1)
            Else
                ' Enum.ToObject does not check the range, so a stored 2 becomes Space while a
                ' stored 7 is kept as an undefined member.
                fld.SetValue(boxed, [Enum].ToObject(fld.FieldType, CInt(val)))
            End If
        Next
        m_Joken = CType(boxed, Joken)
        Return 0
    End Function

End Module
