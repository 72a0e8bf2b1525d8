Imports System.Data.SqlClient

''' <summary>
''' 帳票の保存条件（運用設定マスタ C15_UNYO に、この画面の PG_ID・TAN_CD '' で "Joken&lt;番号&gt;_&lt;項目&gt;" の
''' キーごとに保存）と、出力する列・並び順の選択。
''' </summary>
Public Module FK12

    ''' <summary>出力する列</summary>
    Public Structure gtypFK12_ColSelect
        ''' <summary>SELECT 句に置く列（式）</summary>
        Public SqlColNm As String
    End Structure

    ''' <summary>出力する列（並び順）</summary>
    Public gusrFK12_ColSelect() As gtypFK12_ColSelect = New gtypFK12_ColSelect() {}
    ''' <summary>並べ替えの列（3 つ、使わないものは ""）</summary>
    Public gintFK12_SortCol() As String = New String() {"", "", ""}
    ''' <summary>並べ替えの向き（"ASC" / "DESC"）</summary>
    Public gstrFK12_SortType() As String = New String() {"", "", ""}

    ''' <summary>
    ''' KeyNo uses the length of this suffix to cut the number out of a key.
    ''' </summary>
    Private Const C_KEY_NM As String = "_JokenNm"

    ''' <summary>条件名 PI_JokenNm の保存番号を PO_JokenNo に。0、なければ 15、エラーは -255（PO_ErrMsg）。</summary>
    Public Function GetJokenNo(ByVal PI_JokenNm As String, ByRef PO_JokenNo As Integer, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        Dim dt As DataTable = Nothing
        ' dt is set only when the read succeeds, so returning here avoids using Nothing.
        If ReadJokenNames(dt, PO_ErrMsg) < 0 Then Return -255
        For Each row As DataRow In dt.Rows
            ' A key that does not parse gives 0 and is skipped by the check below.
            Dim no As Integer = KeyNo(row("UNYO_KEY").ToString())
            ' ReadJokenNames has no ORDER BY, so if two numbers carry the same name, which one is
            ' returned depends on the order the rows come back in.
            If no > 0 AndAlso row("UNYO_VAL").ToString().Trim() = If(PI_JokenNm, "").Trim() Then
                PO_JokenNo = no
                Return 0
            End If
        Next
        Return 15
    End Function

    ''' <summary>まだ使われていない保存番号（使われている最大の番号 + 1）を PO_JokenNo に。0、エラーは -255。</summary>
    Public Function GetNewJokenNo(ByRef PO_JokenNo As Integer, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        Dim dt As DataTable = Nothing
        If ReadJokenNames(dt, PO_ErrMsg) < 0 Then Return -255
        ' max starts at 0, so the first saved condition gets number 1. Example: keys numbered 1
        ' and 4 give 5; gaps are not reused, and negative numbers never raise max.
        Dim max As Integer = 0
        For Each row As DataRow In dt.Rows
            max = Math.Max(max, KeyNo(row("UNYO_KEY").ToString()))
        Next
        PO_JokenNo = max + 1
        Return 0
    End Function

    ''' <summary>
    ''' キーが PI_Prefix（"Joken3_" など）で始まる保存行（UNYO_KEY, UNYO_VAL）を PO_Ds に。0、行がなければ 15、
    ''' エラーは -255（PO_ErrMsg）。
    ''' </summary>
    Public Function ReadUserJoken(ByVal PI_Prefix As String, ByRef PO_Ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        ' A caller may pass Nothing, and then a new DataSet is made.
        If PO_Ds Is Nothing Then PO_Ds = New DataSet
        ' LEFT(UNYO_KEY, @LEN) = @PREFIX is a prefix match; because the prefix ends in "_",
        ' "Joken1_" does not match "Joken12_" rows. PI_Prefix must not be Nothing, since its
        ' Length is read with no Try.
        Dim ret As Com01Def.Com01Err = FK01.gcnnMain.ExecuteAdapter(
            "SELECT UNYO_KEY, UNYO_VAL FROM C15_UNYO WHERE KAISYA_CD = @KAISYA_CD AND PG_ID = @PG_ID AND TAN_CD = '' " &
            "AND LEFT(UNYO_KEY, @LEN) = @PREFIX ORDER BY UNYO_KEY", PO_Ds, "",
            New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd), New SqlParameter("@PG_ID", FK01.gstrPgID),
            New SqlParameter("@LEN", PI_Prefix.Length), New SqlParameter("@PREFIX", PI_Prefix))
        If ret < 0 Then
            PO_ErrMsg = "運用設定マスタの読込みに失敗しました" & vbCrLf & FK01.gcnnMain.ErrMsg
            Return -255
        End If
        ' An ExecuteAdapter result of Inv is reported as 15; any other non-negative result is
        ' reported as 0.
        Return If(ret = Com01Def.Com01Err.Inv, 15, 0)
    End Function

    ''' <summary>この画面の保存条件の名前を保存番号の順に PO_Names に。0、エラーは -255（PO_ErrMsg）。</summary>
    Public Function GetJokenNmList(ByRef PO_Names As List(Of String), ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        Dim dt As DataTable = Nothing
        If ReadJokenNames(dt, PO_ErrMsg) < 0 Then Return -255
        ' Keys that do not parse are dropped, and the rest are sorted by number, not by key text,
        ' so Joken10 comes after Joken9.
        PO_Names = dt.Rows.Cast(Of DataRow)().Where(Function(r) KeyNo(r("UNYO_KEY").ToString()) > 0) _
            .OrderBy(Function(r) KeyNo(r("UNYO_KEY").ToString())).Select(Function(r) r("UNYO_VAL").ToString().Trim()).ToList()
        Return 0
    End Function

    ''' <summary>条件名 PI_JokenNm の保存行（Joken&lt;番号&gt;_ の行すべて）を消す。0、保存されていなければ 15、エラーは -255（PO_ErrMsg）。</summary>
    Public Function DeleteUserJoken(ByVal PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        Dim no As Integer
        ' 15 (name not saved) and -255 are passed straight back, with the message set by
        ' GetJokenNo.
        Dim ret As Integer = GetJokenNo(PI_JokenNm, no, PO_ErrMsg)
        If ret <> 0 Then Return ret
        ' The trailing underscore keeps the delete for number 1 from touching the rows of numbers
        ' 10 to 19.
        Dim prefix As String = "Joken" & no & "_"
        ' This removes the name row and every item row of that number in one statement.
        If FK01.gcnnMain.RunSql(
            "DELETE FROM C15_UNYO WHERE KAISYA_CD = @KAISYA_CD AND PG_ID = @PG_ID AND TAN_CD = '' AND LEFT(UNYO_KEY, @LEN) = @PREFIX", 0,
            New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd), New SqlParameter("@PG_ID", FK01.gstrPgID),
            New SqlParameter("@LEN", prefix.Length), New SqlParameter("@PREFIX", prefix)) < 0 Then
            PO_ErrMsg = "運用設定マスタの削除に失敗しました" & vbCrLf & FK01.gcnnMain.ErrMsg
            Return -255
        End If
        Return 0
    End Function

    ''' <summary>
    ''' 出力する列（チェックした順）と並べ替え（3 つ、昇順・降順）を FRM_FK12 で選ばせ、gusrFK12_ColSelect・
    ''' gintFK12_SortCol・gstrFK12_SortType に入れる。PI_Cols(i, 0) は項目の見出し、(i, 1) は SELECT 句に置く列。
    ''' 選んだら 0、やめたら 100。
    ''' </summary>
    Public Function FK12_SelectCol(ByVal PI_Owner As IWin32Window, ByVal PI_Title As String, ByVal PI_Cols As String(,)) As Integer
        ' Using disposes the dialog after it closes. Only OK returns 0; Cancel or closing the
        ' window returns 100.
        Using dlg As New FRM_FK12(PI_Title, PI_Cols)
            Return If(dlg.ShowDialog(PI_Owner) = DialogResult.OK, 0, 100)
        End Using
    End Function

    ''' <summary>この画面の保存条件の名前の行（UNYO_KEY が Joken&lt;番号&gt;_JokenNm）</summary>
    Private Function ReadJokenNames(ByRef PO_Dt As DataTable, ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        Dim ret As Com01Def.Com01Err = FK01.gcnnMain.ExecuteAdapter(
            "SELECT UNYO_KEY, UNYO_VAL FROM C15_UNYO WHERE KAISYA_CD = @KAISYA_CD AND PG_ID = @PG_ID AND TAN_CD = '' " &
            "AND UNYO_KEY LIKE 'Joken%JokenNm'", ds, "",
            New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd), New SqlParameter("@PG_ID", FK01.gstrPgID))
        If ret < 0 Then
            PO_ErrMsg = "運用設定マスタの読込みに失敗しました" & vbCrLf & FK01.gcnnMain.ErrMsg
            Return -255
        End If
        ' A successful read always yields Tables(0); the callers read its rows directly.
        PO_Dt = ds.Tables(0)
        Return 0
    End Function

    ''' <summary>"Joken12_JokenNm" の 12（形が違えば 0）</summary>
    Private Function KeyNo(ByVal PI_Key As String) As Integer
        Dim no As Integer
        ' Example: "Joken12_JokenNm" has length 15, so Substring(5, 15 - 5 - 8) gives "12".
        ' "Joken_JokenNm" gives an empty text, which fails to parse and returns 0. A key that
        ' passes both tests is at least 13 characters long, so the length is never negative.
        If PI_Key.StartsWith("Joken") AndAlso PI_Key.EndsWith(C_KEY_NM) AndAlso
            Integer.TryParse(PI_Key.Substring(5, PI_Key.Length - 5 - C_KEY_NM.Length), no) Then Return no
        Return 0
    End Function

End Module
