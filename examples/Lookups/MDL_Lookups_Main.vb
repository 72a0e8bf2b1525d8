Imports System.Data.SqlClient

''' <summary>
''' Example of the slip lookups: a calling screen opens each lookup through its module's
''' ShowSansyo, as the entry programs do, and prints the slips that were picked (on the console
''' and in the screen's list). It puts its own slips in the database first (data numbers 9900xx,
''' a current and a deleted one of each kind, with the deleted one in the history table) and
''' takes them out again at the end.
''' </summary>
Module MDL_Lookups_Main

    ''' <summary>
    ''' 990001 and 990002 are the current slips. RemoveSlips deletes the whole range up to
    ''' C_LOG_DATA_NO.
    ''' </summary>
    Private Const C_DATA_NO As Integer = 990001     '現在の伝票（+1 も）
    ''' <summary>
    ''' The deleted slip exists only in the history tables, under this number.
    ''' </summary>
    Private Const C_LOG_DATA_NO As Integer = 990009 '削除された伝票（履歴のみ）

    ''' <summary>
    ''' The slip date for every row, fixed when the module starts.
    ''' </summary>
    Private m_Ymd As String = Date.Today.ToString("yyyyMMdd")

    <STAThread()>
    Function Main() As Integer
        Application.EnableVisualStyles()
        Dim msg As String = ""
        FK01.gstrPgID = "D11"
        If FK01.FK01_Initialize(True, msg) <> 0 Then
            Console.WriteLine(msg)
            Return 1
        End If
        Try
            ' Removing before inserting clears rows left by an earlier run that ended early, so
            ' the inserts do not meet existing keys.
            RemoveSlips()
            PutSlips()
            Application.Run(New FRM_Lookups())
            Return 0
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            Return 1
        Finally
            ' The Finally runs after a normal close and after an exception alike. It ends every
            ' lookup module before the slips are removed and the connection finalised.
            FK03Jyu.EndSansyo()
            FK03Htu.EndSansyo()
            FK03Uri.EndSansyo()
            FK03Sir.EndSansyo()
            FK03Nsk.EndSansyo()
            FK03Nyk.EndSansyo()
            FK03Prd.EndSansyo()
            RemoveSlips()
            FK01.FK01_Finalize()
        End Try
    End Function

    ''' <summary>The calling screen: one button a lookup, and the list of what was picked.</summary>
    Private Class FRM_Lookups
        Inherits Form

        ''' <summary>
        ''' IntegralHeight False lets the list fill the space left below the button panel exactly.
        ''' </summary>
        Private ReadOnly m_Lst As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}

        Public Sub New()
            Me.Name = "FRM_Lookups"
            Me.Text = "伝票参照の例"
            Me.ClientSize = New Size(1100, 300)
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = New Point(0, 0)
            Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 40}
            AddButton(pnl, "&1 受注参照", AddressOf ShowJyu)
            AddButton(pnl, "&2 発注検索", AddressOf ShowHtu)
            AddButton(pnl, "&3 売上伝票検索", AddressOf ShowUri)
            AddButton(pnl, "&4 仕入伝票参照", AddressOf ShowSir)
            AddButton(pnl, "&5 入出庫伝票検索", AddressOf ShowNsk)
            AddButton(pnl, "&6 入金伝票検索", AddressOf ShowNyk)
            AddButton(pnl, "&7 商品振替伝票検索", AddressOf ShowPrd)
            Me.Controls.Add(m_Lst)
            ' Docking goes from the end of the Controls collection. The panel, added last, takes
            ' the top first, and the list then fills what is left.
            Me.Controls.Add(pnl)
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            ' Esc ends the example (the lookups are closed and the slips taken out in Main).
            If keyData = Keys.Escape Then
                Me.Close()
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Private Sub AddButton(ByVal PI_Pnl As FlowLayoutPanel, ByVal PI_Text As String, ByVal PI_Job As Action)
            ' The name is "btn" plus the character after "&", so "&1 受注参照" gives btn1.
            Dim btn As New Button With {.Text = PI_Text, .Width = 150, .Height = 28, .Name = "btn" & PI_Text.Substring(1, 1)}
            ' BeginInvoke posts the job to the message queue, so the lookup opens after the Click
            ' handler has returned.
            AddHandler btn.Click, Sub() Me.BeginInvoke(PI_Job)
            PI_Pnl.Controls.Add(btn)
        End Sub

        Private Sub Print(ByVal PI_Name As String, ByVal PI_Ret As Integer, ByVal PI_Picked As IEnumerable(Of String))
            Dim lines As New List(Of String)
            ' A return of 0 prints the count of picked slips and 100 prints a close without a
            ' pick. Any other value is printed as an error code.
            lines.Add(PI_Name & ": " & If(PI_Ret = 0, "picked " & PI_Picked.Count(), If(PI_Ret = 100, "closed without a pick", "error " & PI_Ret)))
            lines.AddRange(PI_Picked.Select(Function(s) "  " & s))
            For Each s As String In lines
                Console.WriteLine(s)
                m_Lst.Items.Add(s)
            Next
        End Sub

        Private Sub ShowJyu()
            Dim lst As New List(Of FK03Jyu.gtypFK03Jyu)
            ' Each lookup gets the form as its owner and a list that receives the picked slips.
            ' The last argument chooses how history data is treated.
            Dim ret As Integer = FK03Jyu.ShowSansyo(Me, lst, FK03Jyu.genmFK03InitialCond_SyukkaFl.Any, True, False, FK03Jyu.genmFK03JyuInitialCond_LogData.Include)
            Print("受注参照", ret, lst.Select(Function(d) "受注No " & d.JYU_NO & " " & d.DEN_YMD & " " & d.TOKSK_CD & " " & d.TOKSK_NM1 & " " & d.KENMEI & If(d.LOG_FL = FKDef.genmLogKbn.Delete, " (削除)", "")))
        End Sub

        Private Sub ShowHtu()
            Dim lst As New List(Of FK03Htu.gtypFK03Htu)
            ' This call passes Declude where every other lookup passes Include.
            Dim ret As Integer = FK03Htu.ShowSansyo(Me, lst, FK03Htu.genmFK03InitialCond_NyuukaFl.Mi, True, False, FK03Htu.genmFK03HtuInitialCond_LogData.Declude)
            Print("発注検索", ret, lst.Select(Function(d) "発注No " & d.HTU_NO & " " & d.DEN_YMD & " " & d.SIRSK_CD & " " & d.SIRSK_NM1 & " " & d.KENMEI & If(d.LOG_FL = FKDef.genmLogKbn.Delete, " (削除)", "")))
        End Sub

        Private Sub ShowUri()
            Dim lst As New List(Of FK03Uri.gtypFK03Uri)
            Dim ret As Integer = FK03Uri.ShowSansyo(Me, lst, FK03Uri.genmFK03InitialCond_KeijoFl.Any, False, False, FK03Uri.genmFK03UriInitialCond_LogData.Include)
            ' KEIJO_FL is printed as its number.
            Print("売上伝票検索", ret, lst.Select(Function(d) "伝票No " & d.DEN_NO & " " & d.DEN_YMD & " " & d.TOKSK_CD & " " & d.TOKSK_NM1 & " " & d.KENMEI & " 計上 " & CInt(d.KEIJO_FL) & If(d.LOG_FL = FKDef.genmLogKbn.Delete, " (削除)", "")))
        End Sub

        Private Sub ShowSir()
            Dim lst As New List(Of FK03Sir.gtypFK03Sir)
            Dim ret As Integer = FK03Sir.ShowSansyo(Me, lst, FK03Sir.genmFK03SirDenTypeBit.Normal, FK03Sir.genmFK03HaifuZumiJogaiBit.Checked, FK03Sir.genmFK03InitialCond_KeijoFl.Any, True, False, FK03Sir.genmFK03SirInitialCond_LogData.Include)
            Print("仕入伝票参照", ret, lst.Select(Function(d) "伝票No " & d.DEN_NO & " " & d.DEN_YMD & " " & d.SIRSK_CD & " " & d.SIRSK_NM1 & " " & d.KENMEI & " 配賦済 " & d.HAIFU_SUMI_FL & If(d.LOG_FL = FKDef.genmLogKbn.Delete, " (削除)", "")))
        End Sub

        Private Sub ShowNsk()
            Dim lst As New List(Of FK03Nsk.gtypFK03Nsk)
            Dim ret As Integer = FK03Nsk.ShowSansyo(Me, lst, True, FK03Nsk.genmFK03NskInitialCond_LogData.Include)
            Print("入出庫伝票検索", ret, lst.Select(Function(d) "伝票No " & d.DEN_NO & " " & d.DEN_YMD & " " & d.DENKU_RM & " " & d.SYUSOUKO_RM & "→" & d.NYUSOUKO_RM & " 金額 " & d.DENPYO_KIN.ToString("#,##0") & If(d.LOG_FL = FKDef.genmLogKbn.Delete, " (削除)", "")))
        End Sub

        Private Sub ShowNyk()
            Dim lst As New List(Of FK03Nyk.gtypFK03Nyk)
            Dim ret As Integer = FK03Nyk.ShowSansyo(Me, lst, False, FK03Nyk.genmFK03NykInitialCond_LogData.Include)
            Print("入金伝票検索", ret, lst.Select(Function(d) "伝票No " & d.DEN_NO & " " & d.DEN_YMD & " " & d.TOKSK_CD & " " & d.TOKSK_NM1 & " 入金額 " & d.DENPYO_KIN.ToString("#,##0") & If(d.LOG_FL = FKDef.genmLogKbn.Delete, " (削除)", "")))
        End Sub

        Private Sub ShowPrd()
            Dim lst As New List(Of FK03Prd.gtypFK03Prd)
            Dim ret As Integer = FK03Prd.ShowSansyo(Me, lst, True, True, FK03Prd.genmFK03PrdInitialCond_LogData.Include)
            Print("商品振替伝票検索", ret, lst.Select(Function(d) "伝票No " & d.DEN_NO & " " & d.DEN_YMD & " " & d.KANSEIHIN_CD & " " & d.KANSEIHIN_NM1 & " 金額 " & d.KIN.ToString("#,##0") & If(d.LOG_FL = FKDef.genmLogKbn.Delete, " (削除)", "")))
        End Sub

    End Class

#Region "伝票"
    ''' <summary>
    ''' Read once when the module starts, so every inserted row gets the same timestamp.
    ''' </summary>
    Private ReadOnly m_Now As Date = Date.Now

    Private Sub Exec(ByVal PI_Sql As String, ByVal ParamArray PI_Values() As Object)
        Dim prms As New List(Of SqlParameter)
        For ii As Integer = 0 To PI_Values.Length - 1
            prms.Add(New SqlParameter("@p" & ii, PI_Values(ii)))
        Next
        prms.Add(New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd))
        If FK01.gcnnMain.RunSql(PI_Sql, 0, prms.ToArray()) < 0 Then
            Throw New InvalidOperationException(FK01.gcnnMain.ErrMsg & vbCrLf & PI_Sql)
        End If
    End Sub

    ''' <summary>A row of PI_Tbl (or of its history table DR.._LOG, as deleted with LOG_FL 4) with the given columns.</summary>
    Private Sub PutRow(ByVal PI_Tbl As String, ByVal PI_Log As Boolean, ByVal PI_Cols As String, ByVal ParamArray PI_Vals() As Object)
        ' The history table name drops the first character and wraps the rest: D06_JYU_HD becomes
        ' DR06_JYU_HD_LOG.
        Dim tbl As String = If(PI_Log, "DR" & PI_Tbl.Substring(1) & "_LOG", PI_Tbl)
        Dim vals As New List(Of Object)(PI_Vals)
        ' The timestamp goes last, so its parameter is @p plus the value count. For example, with
        ' seven values it is @p7, used for TRK_YMD, MNT_YMD and CHG_YMD.
        vals.Add(m_Now)
        Dim n As String = "@p" & PI_Vals.Length
        ' Every row gets INPMAN 'EX01' and CNTER 0. History rows also get LOG_FL 4.
        Exec("INSERT INTO " & tbl & " (KAISYA_CD, " & PI_Cols & ", TRK_YMD, MNT_YMD, CHG_YMD, INPMAN, CNTER" & If(PI_Log, ", LOG_FL", "") & ") VALUES (@KAISYA_CD, " &
             String.Join(", ", Enumerable.Range(0, PI_Vals.Length).Select(Function(i) "@p" & i)) & ", " & n & ", " & n & ", " & n &
             ", 'EX01', 0" & If(PI_Log, ", 4", "") & ")", vals.ToArray())
    End Sub

    ''' <summary>
    ''' Each entry is "table key-column code" split on spaces by RemoveSlips. It must list every
    ''' master PutSlips inserts.
    ''' </summary>
    Private ReadOnly m_Masters As String() = {"M29_TANTO TAN_CD EX01", "M32_TOKSK TOKSK_CD EXT1", "M42_SIRSK SIRSK_CD EXS1", "M52_HIN HIN_CD EXH1", "M52_HIN HIN_CD EXH2",
                                                "M50_SOUKO SOUKO_CD EXW1", "M50_SOUKO SOUKO_CD EXW2", "M24_KOZA KOZA_CD EXK1"}

    ''' <summary>
    ''' The example's masters, then two current slips and one deleted slip (only in the history
    ''' table, LOG_FL 4) of each kind. The first order, purchase order, sale or purchase is still
    ''' open (not shipped, received or booked), the second is done.
    ''' </summary>
    Private Sub PutSlips()
        ' Masters are inserted with SIYO_KBN 1, and only the columns named here.
        Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'EX01', '例担当者', '例担当', 1)")
        Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'EXT1', '例得意先株式会社', '例得意先', 1)")
        Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1, SIRSK_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'EXS1', '例仕入先株式会社', '例仕入先', 1)")
        Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'EXH1', '例商品Ａ', '例商品Ａ', 1)")
        Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'EXH2', '例部材Ｂ', '例部材Ｂ', 1)")
        Exec("INSERT INTO M50_SOUKO (KAISYA_CD, SOUKO_CD, SOUKO_NM, SOUKO_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'EXW1', '例倉庫１', '例倉庫１', 1)")
        Exec("INSERT INTO M50_SOUKO (KAISYA_CD, SOUKO_CD, SOUKO_NM, SOUKO_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'EXW2', '例倉庫２', '例倉庫２', 1)")
        Exec("INSERT INTO M24_KOZA (KAISYA_CD, KOZA_CD, KOZA_NM, SIYO_KBN) VALUES (@KAISYA_CD, 'EXK1', '例銀行当座', 1)")

        ' ii 0 gives the open slip 990001, ii 1 the finished slip 990002, and ii 2 the deleted
        ' slip 990009, which is written only to the history tables.
        For ii As Integer = 0 To 2
            Dim isLog As Boolean = (ii = 2)
            Dim no As Integer = If(isLog, C_LOG_DATA_NO, C_DATA_NO + ii)
            ' done is 1 only for the second slip. It is used as the flag value or as a multiplier
            ' for it.
            Dim done As Integer = If(ii = 1, 1, 0)
            '受注
            PutRow("D06_JYU_HD", isLog, "JDATA_NO, JYU_NO, DEN_YMD, TOKSK_CD, TOKSK_NM1, KENMEI, TAN_CD", no, CStr(no).PadLeft(9), m_Ymd, "EXT1", "例得意先株式会社", "例の受注" & (ii + 1), "EX01")
            ' The shipped flag is 0 for the open order and genmSyukkaFl.All for the finished one.
            PutRow("D07_JYU_BD", isLog, "JDATA_NO, JMEI_SEQ, LINE_NO, HIN_CD, SUR, SYUKKA_FL", no, 1, 1, "EXH1", 5, done * CInt(FKDef.genmSyukkaFl.All))
            '発注
            PutRow("D21_HTU_HD", isLog, "HDATA_NO, HTU_NO, DEN_YMD, SIRSK_CD, SIRSK_NM1, KENMEI, TAN_CD", no, CStr(no).PadLeft(9), m_Ymd, "EXS1", "例仕入先株式会社", "例の発注" & (ii + 1), "EX01")
            PutRow("D22_HTU_BD", isLog, "HDATA_NO, HMEI_SEQ, LINE_NO, HIN_CD, SUR, NYUUKA_FL", no, 1, 1, "EXH2", 8, done)
            '売上
            PutRow("D11_URI_HD", isLog, "DATA_NO, DEN_NO, DEN_YMD, TOKSK_CD, TOKSK_NM1, KENMEI, TAN_CD, KEIJO_FL", no, no, m_Ymd, "EXT1", "例得意先株式会社", "例の売上" & (ii + 1), "EX01", done)
            PutRow("D12_URI_BD", isLog, "DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, SUR", no, 1, 1, "EXH1", 3)
            '仕入（2 件目は計上済で配賦済）
            PutRow("D31_SIR_HD", isLog, "DATA_NO, DEN_NO, DEN_YMD, SIRSK_CD, SIRSK_NM1, KENMEI, TAN_CD, KEIJO_FL, HAIFU_SUMI_FL", no, no, m_Ymd, "EXS1", "例仕入先株式会社", "例の仕入" & (ii + 1), "EX01", done, done)
            PutRow("D32_SIR_BD", isLog, "DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, SUR", no, 1, 1, "EXH2", 4)
            '入出庫（入庫 711: EXW1 へ、移動 710: EXW1 → EXW2）
            PutRow("D41_NYUSYU_HD", isLog, "DATA_NO, DEN_NO, DEN_YMD, IN_YMD, OUT_YMD, DENKU_CD, NYUSOUKO_CD, SYUSOUKO_CD, TAN_CD, TEKI_NM1, TOTAL_KIN, LINE_CNT", no, no, m_Ymd, m_Ymd, If(ii = 0, "", m_Ymd), If(ii = 0, "711", "710"), If(ii = 0, "EXW1", "EXW2"), If(ii = 0, "", "EXW1"), "EX01", "入出庫の例" & (ii + 1), 5000 * (ii + 1), 1)
            PutRow("D42_NYUSYU_BD", isLog, "DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, HIN_NM1, SUR, LOT_NO", no, 1, 1, "EXH1", "例商品Ａ", 5, "EX-LOT-" & (ii + 1))
            '入金（口座 EXK1 への振込、2 件目は手形）
            PutRow("D71_NYUKN_HD", isLog, "DATA_NO, DEN_NO, DEN_YMD, TOKSK_CD, SEQSK_CD, TAN_CD, TEKI_NM1, TOTAL_KIN, LINE_CNT", no, no, m_Ymd, "EXT1", "EXT1", "EX01", "入金の例" & (ii + 1), 20000 * (ii + 1), 1)
            ' Only the second payment has a bill number.
            PutRow("D72_NYUKN_BD", isLog, "DATA_NO, KOZA_CD, TEG_NO, BIKOU", no, "EXK1", If(ii = 1, "TEG-0002", ""), "入金明細" & (ii + 1))
            '商品振替: 完成品 EXH1、部材 EXH2
            PutRow("D61_PRD_HD", isLog, "DATA_NO, DEN_NO, DEN_YMD, KANSEIHIN_CD, TAN_CD, SOUKO_CD, SUR, KIN, LINE_CNT, PRD_STATE, BIKOU", no, no, m_Ymd, "EXH1", "EX01", "EXW1", 10 + ii, 10000 * (ii + 1), 1, 2, "振替の例" & (ii + 1))
            PutRow("D62_PRD_BD", isLog, "DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, SUR", no, 1, 1, "EXH2", 2)
        Next
    End Sub

    Private Sub RemoveSlips()
        ' Each entry is "table key-column"; order and purchase-order tables key on JDATA_NO and
        ' HDATA_NO.
        For Each tbl As String In New String() {"D06_JYU_HD JDATA_NO", "D07_JYU_BD JDATA_NO", "D21_HTU_HD HDATA_NO", "D22_HTU_BD HDATA_NO", "D11_URI_HD DATA_NO", "D12_URI_BD DATA_NO", "D31_SIR_HD DATA_NO", "D32_SIR_BD DATA_NO", "D41_NYUSYU_HD DATA_NO", "D42_NYUSYU_BD DATA_NO", "D71_NYUKN_HD DATA_NO", "D72_NYUKN_BD DATA_NO", "D61_PRD_HD DATA_NO", "D62_PRD_BD DATA_NO"}
            Dim a As String() = tbl.Split(" "c)
            ' BETWEEN 990001 and 990009 covers all three data numbers. The same range is then
            ' cleared from the table's DR.._LOG history table.
            Exec("DELETE FROM " & a(0) & " WHERE " & a(1) & " BETWEEN @p0 AND @p1 AND KAISYA_CD = @KAISYA_CD", C_DATA_NO, C_LOG_DATA_NO)
            Exec("DELETE FROM DR" & a(0).Substring(1) & "_LOG WHERE " & a(1) & " BETWEEN @p0 AND @p1 AND KAISYA_CD = @KAISYA_CD", C_DATA_NO, C_LOG_DATA_NO)
        Next
        For Each m As String In m_Masters
            Dim a As String() = m.Split(" "c)
            ' Each master row is deleted by its code.
            Exec("DELETE FROM " & a(0) & " WHERE " & a(1) & " = @p0 AND KAISYA_CD = @KAISYA_CD", a(2))
        Next
    End Sub
#End Region

End Module
