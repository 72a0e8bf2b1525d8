Imports System.Data.SqlClient

''' <summary>
''' マスタ参照画面（Ctl_GcCdBox.ShowSansyo が開く）。コード・名称（カナ）の一部でマスタを探し、選んだ行の
''' コードを SelectedCd に返す（DialogResult.OK）。
''' </summary>
Public Class FRM_COM_MstSansyo

    ''' <summary>マスタ一つの読み方：表、コード・名称・略名・カナの列、分類区分、使用区分の有無</summary>
    Private NotInheritable Class SansyoDef
        ''' <summary>
        ''' Title becomes the window caption with 検索 appended, as in 得意先検索, and also starts the
        ''' error message when a search fails.
        ''' </summary>
        Public Title As String
        Public Table As String
        Public CdCol As String
        Public NmCol As String
        ''' <summary>
        ''' An empty RmCol or KmCol means the master has no such column. RM is then selected as a
        ''' constant '' and hidden in the list, and an empty KmCol is left out of the search
        ''' condition.
        ''' </summary>
        Public RmCol As String = ""
        Public KmCol As String = ""
        ''' <summary>
        ''' KbnCol and KbnVal are set together. When KbnCol is empty, ReadRows adds no class
        ''' condition.
        ''' </summary>
        Public KbnCol As String = ""
        Public KbnVal As String = ""
        ''' <summary>
        ''' When HasSiyo is False, the SIYO_KBN condition is skipped even if the caller asked for
        ''' only the rows in use.
        ''' </summary>
        Public HasSiyo As Boolean
        ''' <summary>
        ''' ZaikoCol is set only for the product master, so PI_ZaikoYou has no effect on any other
        ''' master.
        ''' </summary>
        Public ZaikoCol As String = ""
    End Class

    ''' <summary>一度に表示する行の上限</summary>
    Private Const MAX_ROWS As Integer = 1000

    ''' <summary>
    ''' Chosen once in the constructor and used by every search the form runs.
    ''' </summary>
    Private ReadOnly m_Def As SansyoDef
    ''' <summary>
    ''' These flags are passed to ReadRows on every search. FindOne does not use them; it takes its
    ''' own flag and always passes False for the stock condition.
    ''' </summary>
    Private ReadOnly m_SiyoOn As Boolean
    Private ReadOnly m_ZaikoYou As Boolean

    ''' <summary>選ばれたコード（選ばずに閉じたときは ""）</summary>
    Public Property SelectedCd As String = ""

    ''' <param name="PI_Type">参照するマスタ</param>
    ''' <param name="PI_SiyoOn">True：使用するものだけ</param>
    ''' <param name="PI_ZaikoYou">True：在庫を持つ商品だけ（商品マスタ）</param>
    ''' <param name="PI_Joken">初めの検索文字</param>
    Public Sub New(ByVal PI_Type As Ctl_GcCdBox.CdBoxMstType, ByVal PI_SiyoOn As Boolean, ByVal PI_ZaikoYou As Boolean, ByVal PI_Joken As String)
        InitializeComponent()
        ' GetDef must run before the caption is set, because the caption is built from
        ' m_Def.Title.
        m_Def = GetDef(PI_Type)
        m_SiyoOn = PI_SiyoOn
        m_ZaikoYou = PI_ZaikoYou
        Me.Text = m_Def.Title & "検索"
        ' A Nothing argument becomes "". The first search runs in the Shown handler, not here.
        txtJoken.Text = If(PI_Joken, "").Trim()
    End Sub

    Private Shared Function GetDef(ByVal PI_Type As Ctl_GcCdBox.CdBoxMstType) As SansyoDef
        ' Each case returns a new definition. Any type not matched by an earlier case falls into
        ' Case Else and is read as a supplier class master.
        Select Case PI_Type
            ' Both types read the same table and columns; only the title differs. The next case
            ' pairs supplier and payee in the same way.
            Case Ctl_GcCdBox.CdBoxMstType.Toksk, Ctl_GcCdBox.CdBoxMstType.Seqsk
                Return New SansyoDef With {.Title = If(PI_Type = Ctl_GcCdBox.CdBoxMstType.Toksk, "得意先", "請求先"), .Table = "M32_TOKSK",
                    .CdCol = "TOKSK_CD", .NmCol = "TOKSK_NM1", .RmCol = "TOKSK_RM", .KmCol = "TOKSK_KM", .HasSiyo = True}
            Case Ctl_GcCdBox.CdBoxMstType.Sirsk, Ctl_GcCdBox.CdBoxMstType.Sihsk
                Return New SansyoDef With {.Title = If(PI_Type = Ctl_GcCdBox.CdBoxMstType.Sirsk, "仕入先", "支払先"), .Table = "M42_SIRSK",
                    .CdCol = "SIRSK_CD", .NmCol = "SIRSK_NM1", .RmCol = "SIRSK_RM", .KmCol = "SIRSK_KM", .HasSiyo = True}
            Case Ctl_GcCdBox.CdBoxMstType.Hin
                ' ZAIKO_YOUHI is read as a flag compared with 1 in ReadRows.
                Return New SansyoDef With {.Title = "商品", .Table = "M52_HIN", .CdCol = "HIN_CD", .NmCol = "HIN_NM", .RmCol = "HIN_RM",
                    .KmCol = "HIN_KM", .HasSiyo = True, .ZaikoCol = "ZAIKO_YOUHI"}
            Case Ctl_GcCdBox.CdBoxMstType.Souko
                Return New SansyoDef With {.Title = "倉庫", .Table = "M50_SOUKO", .CdCol = "SOUKO_CD", .NmCol = "SOUKO_NM", .RmCol = "SOUKO_RM", .HasSiyo = True}
            Case Ctl_GcCdBox.CdBoxMstType.Tanto
                Return New SansyoDef With {.Title = "担当者", .Table = "M29_TANTO", .CdCol = "TAN_CD", .NmCol = "TAN_NM", .RmCol = "TAN_RM", .HasSiyo = True}
            ' Buka, Tiku and Unsou have no HasSiyo, so rows are never filtered by SIYO_KBN for
            ' these masters.
            Case Ctl_GcCdBox.CdBoxMstType.Buka
                Return New SansyoDef With {.Title = "部課", .Table = "M28_BUKA", .CdCol = "BUKA_CD", .NmCol = "BUKA_NM"}
            Case Ctl_GcCdBox.CdBoxMstType.Nounyu
                Return New SansyoDef With {.Title = "納入先", .Table = "M33_NOUNYUSAKI", .CdCol = "NOUNYU_CD", .NmCol = "NOUNYU_NM1",
                    .RmCol = "NOUNYU_RM", .KmCol = "NOUNYU_KM", .HasSiyo = True}
            Case Ctl_GcCdBox.CdBoxMstType.Tiku
                Return New SansyoDef With {.Title = "地区", .Table = "M27_TIKU", .CdCol = "TIKU_CD", .NmCol = "TIKU_NM"}
            Case Ctl_GcCdBox.CdBoxMstType.Koza
                Return New SansyoDef With {.Title = "口座", .Table = "M24_KOZA", .CdCol = "KOZA_CD", .NmCol = "KOZA_NM", .HasSiyo = True}
            Case Ctl_GcCdBox.CdBoxMstType.Unsou
                Return New SansyoDef With {.Title = "運送会社", .Table = "M35_UNSOU", .CdCol = "UNSOU_CD", .NmCol = "UNSOU_NM"}
            Case Ctl_GcCdBox.CdBoxMstType.Soufu
                Return New SansyoDef With {.Title = "送付元", .Table = "M36_SOUFU", .CdCol = "SOUFU_CD", .NmCol = "SOUFU_NM", .RmCol = "SOUFU_RM"}
            Case Ctl_GcCdBox.CdBoxMstType.Kaisyu
                ' GYO_NO = "1" limits the list to one row per method code. FRM_FK17 joins on
                ' K.GYO_NO = 1 the same way.
                Return New SansyoDef With {.Title = "回収・決済方法", .Table = "M23_KAISYU", .CdCol = "KAISYU_CD", .NmCol = "KAISYU_NM",
                                           .KbnCol = "GYO_NO", .KbnVal = "1"}
            ' The type's offset from HinBnr1 plus one becomes the class number, so HinBnr1 gives
            ' class 1 and the title 商品分類1.
            Case Ctl_GcCdBox.CdBoxMstType.HinBnr1 To Ctl_GcCdBox.CdBoxMstType.HinBnr6
                Return BnrDef("商品分類", "M51_HIN_BNR", "HIN_BNR", PI_Type - Ctl_GcCdBox.CdBoxMstType.HinBnr1 + 1)
            Case Ctl_GcCdBox.CdBoxMstType.TokskBnr1 To Ctl_GcCdBox.CdBoxMstType.TokskBnr5
                Return BnrDef("得意先分類", "M31_TOKSK_BNR", "TOKSK_BNR", PI_Type - Ctl_GcCdBox.CdBoxMstType.TokskBnr1 + 1)
            Case Else ' SirskBnr1～5
                ' The class number is measured from SirskBnr1, in the same way as the two ranges
                ' above.
                Return BnrDef("仕入先分類", "M41_SIRSK_BNR", "SIRSK_BNR", PI_Type - Ctl_GcCdBox.CdBoxMstType.SirskBnr1 + 1)
        End Select
    End Function

    ''' <summary>分類マスタ（分類区分 PI_Kbn の行）</summary>
    Private Shared Function BnrDef(ByVal PI_Title As String, ByVal PI_Table As String, ByVal PI_Prefix As String, ByVal PI_Kbn As Integer) As SansyoDef
        ' Column names come from the prefix. For example, "HIN_BNR" with class 2 gives HIN_BNR_CD,
        ' HIN_BNR_NM, HIN_BNR_KBN = "2" and the title 商品分類2. With no RM or KM column, only code
        ' and name are searched.
        Return New SansyoDef With {.Title = PI_Title & CStr(PI_Kbn), .Table = PI_Table, .CdCol = PI_Prefix & "_CD", .NmCol = PI_Prefix & "_NM",
                                   .KbnCol = PI_Prefix & "_KBN", .KbnVal = CStr(PI_Kbn)}
    End Function

    ''' <summary>
    ''' PI_Where（"" または " AND …"）を足してマスタを読む。列は CD, NM, RM。戻り値は 0（あり）、15（なし）、-255（エラー）
    ''' </summary>
    Private Shared Function ReadRows(ByVal PI_Def As SansyoDef, ByVal PI_SiyoOn As Boolean, ByVal PI_ZaikoYou As Boolean,
                                     ByVal PI_Where As String, ByVal PI_Top As Integer, ByRef PO_Table As DataTable,
                                     ByVal ParamArray PI_Params() As SqlParameter) As Integer
        Dim sql As New System.Text.StringBuilder
        ' Every master comes back under the same names CD, NM and RM, so Search and FindOne work
        ' for all masters. The ISNULL wrappers keep DBNull out of the later CStr calls. PI_Top is
        ' MAX_ROWS for Search and 1 for FindOne.
        sql.Append("SELECT TOP " & CStr(PI_Top) & " " & PI_Def.CdCol & " AS CD, ISNULL(" & PI_Def.NmCol & ", '') AS NM, ")
        ' The constant '' keeps an RM column in the result even without RmCol, so Search can
        ' always reach dgvList.Columns("RM").
        sql.Append(If(PI_Def.RmCol = "", "''", "ISNULL(" & PI_Def.RmCol & ", '')") & " AS RM")
        ' Every read is limited to the company code held in FK01.gstrKaiCd.
        sql.Append(" FROM " & PI_Def.Table & " WHERE KAISYA_CD = @KAISYA_CD")
        Dim prms As New List(Of SqlParameter) From {New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)}
        If PI_Def.KbnCol <> "" Then
            sql.Append(" AND " & PI_Def.KbnCol & " = @KBN")
            prms.Add(New SqlParameter("@KBN", PI_Def.KbnVal))
        End If
        ' Both conditions are needed: the caller's flag and a master that has SIYO_KBN. The value
        ' is written into the text from the enum.
        If PI_SiyoOn AndAlso PI_Def.HasSiyo Then sql.Append(" AND SIYO_KBN = " & CStr(CInt(FKDef.genmSiyoKbn.SiyoOn)))
        If PI_ZaikoYou AndAlso PI_Def.ZaikoCol <> "" Then sql.Append(" AND " & PI_Def.ZaikoCol & " = 1")
        ' PI_Where is appended after the fixed conditions, so it must be "" or begin with " AND ".
        ' Rows are always ordered by code.
        sql.Append(PI_Where & " ORDER BY " & PI_Def.CdCol)
        ' Caller parameters follow @KAISYA_CD and @KBN, so callers use other names: Search uses
        ' @CD_LIKE and @NM_LIKE, FindOne uses @CD.
        prms.AddRange(PI_Params)

        Dim ds As New DataSet
        Dim ret As Com01Def.Com01Err = FK01.gcnnMain.ExecuteAdapter(sql.ToString(), ds, "", prms.ToArray())
        ' Any negative result from ExecuteAdapter becomes -255. PO_Table is then left as the
        ' caller passed it.
        If ret < 0 Then Return -255
        ' PO_Table is assigned before the Inv check, so a 15 result still gives Search a table to
        ' bind and show as 0 件.
        PO_Table = ds.Tables(0)
        Return If(ret = Com01Def.Com01Err.Inv, 15, 0)
    End Function

    ''' <summary>
    ''' コード PI_Cd の行の名称・略名を読む（FK02 に検索のないマスタ用）。0（あり）、15（なし）、-255（エラー）
    ''' </summary>
    Friend Shared Function FindOne(ByVal PI_Type As Ctl_GcCdBox.CdBoxMstType, ByVal PI_Cd As String, ByVal PI_SiyoOn As Boolean,
                                   ByRef PO_Nm As String, ByRef PO_Rm As String) As Integer
        ' The lookup is an exact-code match with TOP 1, and the stock condition is always off.
        Dim def As SansyoDef = GetDef(PI_Type)
        Dim tbl As DataTable = Nothing
        ' Both outputs are cleared first, so the caller gets "" for them on 15 or -255.
        PO_Nm = "" : PO_Rm = ""
        ' For example, type Tiku with code "01" reads M27_TIKU where TIKU_CD = @CD = "01" within
        ' the company.
        Dim ret As Integer = ReadRows(def, PI_SiyoOn, False, " AND " & def.CdCol & " = @CD", 1, tbl, New SqlParameter("@CD", PI_Cd))
        If ret = 0 Then
            ' Rows(0) is read only on 0, which ReadRows returns only when the adapter result is
            ' not Inv.
            PO_Nm = CStr(tbl.Rows(0)("NM")).Trim()
            PO_Rm = CStr(tbl.Rows(0)("RM")).Trim()
        End If
        Return ret
    End Function

    ''' <summary>コードが検索文字で始まる、または名称・略名・カナに検索文字を含む行を一覧にする</summary>
    Private Sub Search()
        ' Errors from every step are collected here and shown once in Finally, after the cursor is
        ' restored.
        Dim strErrMsg As String = ""
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim joken As String = txtJoken.Text.Trim()
            Dim where As String = ""
            Dim prms As New List(Of SqlParameter)
            ' With empty text there is no extra condition, and the list shows the first MAX_ROWS
            ' rows in code order.
            If joken <> "" Then
                ' The code is matched as a prefix. Name, short name and kana are matched anywhere,
                ' and all three use the single @NM_LIKE parameter. For example, "AB" gives CD LIKE
                ' 'AB%' and name LIKE '%AB%'.
                where = " AND (" & m_Def.CdCol & " LIKE @CD_LIKE OR " & m_Def.NmCol & " LIKE @NM_LIKE" &
                        If(m_Def.RmCol = "", "", " OR " & m_Def.RmCol & " LIKE @NM_LIKE") &
                        If(m_Def.KmCol = "", "", " OR " & m_Def.KmCol & " LIKE @NM_LIKE") & ")"
                prms.Add(New SqlParameter("@CD_LIKE", joken & "%"))
                prms.Add(New SqlParameter("@NM_LIKE", "%" & joken & "%"))
            End If
            Dim tbl As DataTable = Nothing
            ' Only a negative result counts as failure. A 15 (no rows) goes on and binds an empty
            ' table.
            If ReadRows(m_Def, m_SiyoOn, m_ZaikoYou, where, MAX_ROWS, tbl, prms.ToArray()) < 0 Then
                strErrMsg = m_Def.Title & "の検索に失敗しました。" & vbCrLf & FK01.gcnnMain.ErrMsg
                ' Leaving early skips the binding, so the previous list stays on screen.
                Exit Try
            End If
            dgvList.DataSource = tbl
            dgvList.Columns("CD").HeaderText = "コード"
            dgvList.Columns("NM").HeaderText = "名称"
            dgvList.Columns("RM").HeaderText = "略名"
            ' For masters without RmCol the column would hold only '', so it is hidden.
            dgvList.Columns("RM").Visible = m_Def.RmCol <> ""
            ' The omission note appears whenever the row count reaches the TOP limit. A master
            ' with exactly 1000 matches therefore also shows "1000 件（以降省略）".
            lblCount.Text = CStr(tbl.Rows.Count) & " 件" & If(tbl.Rows.Count >= MAX_ROWS, "（以降省略）", "")
        Catch ex As Exception
            ' Unexpected exceptions are reported the same way, with their message only.
            strErrMsg = ex.Message
        Finally
            Me.Cursor = Cursors.Default
            If strErrMsg <> "" Then MessageBox.Show(Me, strErrMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>選んでいる行のコードを返して閉じる</summary>
    Private Sub Decide()
        ' With an empty list there is no current row, so the form stays open and SelectedCd keeps
        ' "".
        If dgvList.CurrentRow Is Nothing Then Exit Sub
        SelectedCd = CStr(dgvList.CurrentRow.Cells("CD").Value).Trim()
        ' Setting DialogResult to OK before closing lets the caller tell a choice apart from a
        ' plain close.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub FRM_COM_MstSansyo_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' Searches once with the initial text. Focus goes to the list if there are hits, otherwise
        ' to the text box so the user can type.
        Search()
        If dgvList.Rows.Count > 0 Then dgvList.Focus() Else txtJoken.Focus()
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Search()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        Decide()
    End Sub

    Private Sub dgvList_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvList.CellDoubleClick
        ' A RowIndex of -1 is the column header, which does not select anything.
        If e.RowIndex >= 0 Then Decide()
    End Sub

    ''' <summary>検索文字で Enter：検索、↓：一覧へ。一覧で Enter：選択</summary>
    Private Sub FRM_COM_MstSansyo_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' Enter in the text box runs the search. SuppressKeyPress stops the key from going
        ' further.
        If e.KeyCode = Keys.Enter AndAlso Me.ActiveControl Is txtJoken Then
            Search()
            e.Handled = True : e.SuppressKeyPress = True
        ElseIf e.KeyCode = Keys.Down AndAlso Me.ActiveControl Is txtJoken AndAlso dgvList.Rows.Count > 0 Then
            dgvList.Focus()
            e.Handled = True
        ElseIf e.KeyCode = Keys.Enter AndAlso Me.ActiveControl Is dgvList Then
            Decide()
            e.Handled = True : e.SuppressKeyPress = True
        End If
    End Sub

End Class
