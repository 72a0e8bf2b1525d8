Option Explicit On

''' <summary>
''' 受注No別原価表の起動と、画面が共有する条件（m_Joken）。帳票の画面 FRM_LU51_001 はここにないので、起動は
''' その画面と同じように条件を用意して「詳細設定」（FRM_LU51_002）を開き、返ってきた条件を表示する。
''' </summary>
Module MDL_LU51_Main

    Public Const C_MSGBOX_TITLE As String = "受注No別原価表"
    Public Const C_PG_ID As String = "LU51"

    ''' <summary>
    ''' Shared condition: OpenDialog builds it fresh on each call and FRM_LU51_002 reads and writes
    ''' it, so its values after the dialog closes are what gets displayed.
    ''' </summary>
    Public m_Joken As Joken

    ''' <summary>帳票（受注No別・受注行No別の合計表と明細表）</summary>
    Public Enum TyohyoSyu
        ''' <summary>
        ''' The enum members are numbered from 0 in this order, so a fresh Joken starts at
        ''' JyuNoGokei.
        ''' </summary>
        JyuNoGokei
        JyuNoMeisai
        JyuLineNoGokei
        JyuLineNoMeisai
    End Enum

    ''' <summary>納品状況（全て、受注残のみ、売上済みのみ）</summary>
    Public Enum NohinStatus
        ''' <summary>
        ''' All is member 0, so a new Joken starts with every delivery status.
        ''' </summary>
        All
        Zan
        Sumi
    End Enum

    ''' <summary>受注No別原価表の条件</summary>
    Public Structure Joken
        Public Tyohyo As TyohyoSyu
        ''' <summary>True：売上と仕入の対比、False：受注と仕入の対比</summary>
        Public UriTiahi As Boolean
        Public NouhinStatus As NohinStatus
        ''' <summary>売上済みのうち完納のものだけ（完納日の範囲）</summary>
        Public NouhinKanno As Boolean
        Public TokTanCd As String
        Public TokBnrCd1 As String
        Public SumiYmdFr As String
        Public SumiYmdTo As String
        Public NoukiYmdFr As String
        Public NoukiYmdTo As String
        Public TokskKbn1 As String
        Public TokskKbn2 As String
        Public TokskKbn3 As String
        Public TokskKbn4 As String
        Public TokskKbn5 As String
        Public HinBnrCd1 As String
        Public HinBnrCd2 As String
        Public HinBnrCd3 As String
        Public HinBnrCd4 As String
        Public HinBnrCd5 As String
        Public HinBnrCd6 As String
        Public TokJigyouCd As String

        ''' <summary>文字の条件を空にする（他は既定値）</summary>
        Public Sub Initialize()
            ' Only the strings are reset, from Nothing to "". The enums keep their 0 members
            ' (JyuNoGokei, All) and both Booleans stay False.
            TokTanCd = "" : TokBnrCd1 = "" : SumiYmdFr = "" : SumiYmdTo = "" : NoukiYmdFr = "" : NoukiYmdTo = ""
            TokskKbn1 = "" : TokskKbn2 = "" : TokskKbn3 = "" : TokskKbn4 = "" : TokskKbn5 = ""
            HinBnrCd1 = "" : HinBnrCd2 = "" : HinBnrCd3 = "" : HinBnrCd4 = "" : HinBnrCd5 = "" : HinBnrCd6 = ""
            TokJigyouCd = ""
        End Sub
    End Structure

    <STAThread()>
    Sub Main()
        ' PgStart gets Nothing instead of a form factory. The second lambda runs OpenDialog and
        ' always returns 0, even when the dialog is skipped.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Nothing, Function(ByRef PO_ErrMsg As String)
                                                      OpenDialog()
                                                      Return 0
                                                  End Function)
    End Sub

    ''' <summary>帳票画面の代わり：条件を用意して詳細設定を開き、返ってきた条件とプリンタを表示する</summary>
    Sub OpenDialog()
        ' A new structure is assigned before Initialize, so no value from an earlier call is
        ' carried over.
        m_Joken = New Joken
        m_Joken.Initialize()
        Using frm As New FRM_LU51_002
            ' An Abort result already set before the dialog is shown means the form gave up while
            ' it was being built. Nothing is shown or displayed then.
            If frm.DialogResult = DialogResult.Abort Then Exit Sub
            ' The conditions are displayed whether the user chose OK or cancelled; the result only
            ' changes the wording of the message.
            Dim ret As DialogResult = frm.ShowDialog()
            Dim printer As String = ""
            ' Reads the last printer name saved in this program's ini file, under the FRM_LU51_001
            ' section.
            Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, "FRM_LU51_001", "ZenkaiPrinterName", printer)
            Dim sb As New System.Text.StringBuilder
            ' Lists every public field of Joken by reflection, one "name = value" line each.
            ' Convert.ToString prints enum members by name.
            For Each fld As Reflection.FieldInfo In GetType(Joken).GetFields()
                sb.AppendLine(fld.Name & " = " & Convert.ToString(fld.GetValue(m_Joken)))
            Next
            MessageBox.Show(frm.Text & "：" & If(ret = DialogResult.OK, "OK", "キャンセル") & vbCrLf & vbCrLf &
                            sb.ToString() & "プリンタ = " & printer, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Using
    End Sub

End Module
