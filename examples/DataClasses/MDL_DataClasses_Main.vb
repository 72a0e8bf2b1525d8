Imports System.Data.SqlClient

''' <summary>
''' Example of the data classes: a stock-in slip (711) and a stock transfer slip (710) through
''' CLS_D41_Nsk with the ledger rows R31_SOUKO_HIN they post, then one delivery destination
''' (CLS_M33_Nounyu) and one supplier price (CLS_M55_SirskTnk) read, added, changed and deleted.
''' It puts its own products in the database (codes EXHIN*; warehouses EXW*) and takes them and
''' the rows it wrote out again at the end.
''' </summary>
Module MDL_DataClasses_Main

    ''' <summary>
    ''' EXW1 takes the stock-in slip's goods and is the source of the transfer. EXW2 is the
    ''' transfer's destination and EXW3 its transfer warehouse. All the EXW codes are removed by
    ''' RemoveMasters through a LIKE 'EXW%' match.
    ''' </summary>
    Private Const C_SOUKO_MOTO As String = "EXW1"     '出庫倉庫
    Private Const C_SOUKO_SAKI As String = "EXW2"     '入庫倉庫
    Private Const C_SOUKO_IDO As String = "EXW3"      '移動倉庫
    Private Const C_HIN As String = "EXHIN1"          '通常商品
    Private Const C_HIN_LOT As String = "EXHIN2"      'ロット商品
    Private Const C_NOUNYU As String = "EXN001"
    Private Const C_SIRSK As String = "EXS001"

    ''' <summary>
    ''' Data numbers of the slips inserted so far. RemoveMasters deletes their rows even when a run
    ''' stops half way.
    ''' </summary>
    Private m_DataNoLst As New List(Of Integer)

    ''' <summary>
    ''' Returns 0 when every step succeeded, else 1. The program id must be set before
    ''' FK01_Initialize. If initialisation fails, the method returns before the Try, so no cleanup
    ''' or FK01_Finalize runs.
    ''' </summary>
    Function Main() As Integer
        Dim msg As String = ""
        FK01.gstrPgID = "D41"
        If FK01.FK01_Initialize(True, msg) <> 0 Then
            Console.WriteLine(msg)
            Return 1
        End If
        Try
            ' PutMasters runs inside the Try, so a failure while inserting still reaches
            ' RemoveMasters.
            PutMasters()
            ' AndAlso stops at the first part that fails, so the later parts then never run.
            Dim ok As Boolean = RunNsk() AndAlso RunNounyu() AndAlso RunSirskTnk()
            Return If(ok, 0, 1)
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            Return 1
        Finally
            ' Cleanup comes before FK01_Finalize because it still uses the main connection.
            RemoveMasters()
            FK01.FK01_Finalize()
        End Try
    End Function

#Region "入出庫データ"
    Private Function RunNsk() As Boolean
        Dim nsk As New CLS_D41_Nsk(FK01.gcnnMain)
        Dim msg As String = "", denNoMsg As String = "", saiWrnMsg As String = ""
        ' All slip dates are today in yyyyMMdd.
        Dim ymd As String = Date.Today.ToString("yyyyMMdd")

        ' 入庫伝票: 通常商品 10 と ロット商品 6 (ロットNo EX-LOT-1) を入庫倉庫へ
        Dim nyu As CLS_D41_Nsk.gtypNskHd = NewHd("711", ymd)
        ' A stock-in slip needs only the receiving warehouse. Its goods go to EXW1, which the
        ' transfer below then draws from.
        nyu.NYUSOUKO_CD = C_SOUKO_MOTO
        nyu.Bd.Add(NewBd(1, "711", C_HIN, "", 0, 10D, 120D))
        ' The lot product line carries lot number EX-LOT-1 and lot serial 0.
        nyu.Bd.Add(NewBd(2, "711", C_HIN_LOT, "EX-LOT-1", 0, 6D, 300D))
        ' The data number is recorded right after a successful insert, so its rows are removed
        ' even if a later step fails.
        If Not Check("入庫伝票の登録", nsk.InsertOneDenpyo(nyu, FK01.gcnnMain.GetSvrTime(False), True, msg, denNoMsg, saiWrnMsg), msg) Then Return False
        m_DataNoLst.Add(nyu.DATA_NO)
        ' The slip-number message is printed on one line by dropping its CRLFs.
        Console.WriteLine(denNoMsg.Replace(vbCrLf, ""))
        PrintLedger(nyu.DATA_NO)

        ' 移動伝票: 出庫倉庫 → 移動倉庫 → 入庫倉庫 (通常商品 4 と 入庫したロットの 2)
        Dim ido As CLS_D41_Nsk.gtypNskHd = NewHd("710", ymd)
        ido.SYUSOUKO_CD = C_SOUKO_MOTO
        ido.NYUSOUKO_CD = C_SOUKO_SAKI
        ido.IDOSOUKO_CD = C_SOUKO_IDO
        ido.Bd.Add(NewBd(1, "710", C_HIN, "", 0, 4D, 120D))
        ' The lot line takes its lot serial from the stock-in slip's second line, so the transfer
        ' names the lot that slip brought in.
        ido.Bd.Add(NewBd(2, "710", C_HIN_LOT, "EX-LOT-1", nyu.Bd(1).LOT_RENBAN, 2D, 300D))
        If Not Check("移動伝票の登録", nsk.InsertOneDenpyo(ido, FK01.gcnnMain.GetSvrTime(False), True, msg, denNoMsg, saiWrnMsg), msg) Then Return False
        m_DataNoLst.Add(ido.DATA_NO)
        PrintLedger(ido.DATA_NO)

        ' 変更: 読み直して通常商品の数量を 4 → 3
        Dim hd As CLS_D41_Nsk.gtypNskHd = Nothing
        If Not Check("移動伝票の読込", nsk.GetOneDenpyo(ido.DATA_NO, hd, msg), msg) Then Return False
        ' The line is a value type: NewBd calls Initialize on a variable set to Nothing, which
        ' only works for a Structure. bd is therefore a copy and is written back below.
        Dim bd As CLS_D41_Nsk.gtypNskBd = hd.Bd(0)
        bd.SUR = 3D
        ' The amount is recomputed as in NewBd: 3 × 120 = 360, and ZEIOFF follows it.
        bd.KIN = bd.SUR * bd.TANKA
        bd.ZEIOFF = bd.KIN
        bd.KousinSiji = CLS_D41_Nsk.enmKouSiji.Upd
        hd.Bd(0) = bd
        If Not Check("移動伝票の変更", nsk.UpdateOneDenpyo(hd, FK01.gcnnMain.GetSvrTime(False), True, msg), msg) Then Return False
        PrintLedger(ido.DATA_NO)

        ' 削除: 移動伝票、入庫伝票の順
        For Each dataNo As Integer In New Integer() {ido.DATA_NO, nyu.DATA_NO}
            If Not Check("伝票の読込", nsk.GetOneDenpyo(dataNo, hd, msg, True), msg) Then Return False
            If Not Check("伝票の削除 データNo[" & dataNo & "]", nsk.DeleteOneDenpyo(hd, FK01.gcnnMain.GetSvrTime(False), True, msg), msg) Then Return False
            ' After the delete, the ledger listing shows what rows remain for that data number.
            PrintLedger(dataNo)
        Next
        Return True
    End Function

    ''' <summary>
    ''' All five header dates are the same day. The header is marked Add for InsertOneDenpyo.
    ''' </summary>
    Private Function NewHd(ByVal PI_DenkuCd As String, ByVal PI_Ymd As String) As CLS_D41_Nsk.gtypNskHd
        Dim hd As CLS_D41_Nsk.gtypNskHd = Nothing
        hd.Initialize()
        hd.KAISYA_CD = FK01.gstrKaiCd
        hd.DENKU_CD = PI_DenkuCd
        hd.DEN_YMD = PI_Ymd
        hd.OUT_YMD = PI_Ymd
        hd.IN_YMD = PI_Ymd
        hd.SETL_YMD = PI_Ymd
        hd.MON_SIMYMD = PI_Ymd
        hd.TAN_CD = FK01.gstrInpMan
        hd.INPMAN = FK01.gstrInpMan
        hd.KousinSiji = CLS_D41_Nsk.enmKouSiji.Add
        Return hd
    End Function

    ''' <summary>
    ''' MEI_SEQ and LINE_NO both take the sequence, and the product name is the code. The amount is
    ''' quantity × price, for example 10 × 120 = 1200, and ZEIOFF is the same.
    ''' </summary>
    Private Function NewBd(ByVal PI_MeiSeq As Integer, ByVal PI_DenkuCd As String, ByVal PI_HinCd As String, ByVal PI_LotNo As String,
                           ByVal PI_LotRenban As Integer, ByVal PI_Sur As Decimal, ByVal PI_Tanka As Decimal) As CLS_D41_Nsk.gtypNskBd
        Dim bd As CLS_D41_Nsk.gtypNskBd = Nothing
        bd.Initialize()
        bd.MEI_SEQ = PI_MeiSeq
        bd.LINE_NO = PI_MeiSeq
        bd.DENKU_CD = PI_DenkuCd
        bd.HIN_CD = PI_HinCd
        bd.HIN_NM1 = PI_HinCd
        bd.LOT_NO = PI_LotNo
        bd.LOT_RENBAN = PI_LotRenban
        bd.SUR = PI_Sur
        bd.TANKA = PI_Tanka
        bd.KIN = PI_Sur * PI_Tanka
        bd.ZEIOFF = bd.KIN
        bd.INPMAN = FK01.gstrInpMan
        bd.KousinSiji = CLS_D41_Nsk.enmKouSiji.Add
        Return bd
    End Function

    ''' <summary>
    ''' Lists the ledger rows of one data number with DEN_BNR_CD '7' for the current company. When
    ''' none remain it prints just the "0行" line.
    ''' </summary>
    Private Sub PrintLedger(ByVal PI_DataNo As Integer)
        Dim dt As DataTable = Query("SELECT SOUKO_CD, HIN_CD, LOT_RENBAN, LOT_NO, INOUT_YMD, DENKU_CD, SUR, ZEIOFF FROM R31_SOUKO_HIN " &
                                    "WHERE DATA_NO = @DATA_NO AND DEN_BNR_CD = '7' AND KAISYA_CD = @KAISYA_CD ORDER BY DENKU_CD, SOUKO_CD, HIN_CD",
                                    New SqlParameter("@DATA_NO", PI_DataNo), New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd))
        Console.WriteLine("  倉庫商品累計 データNo[" & PI_DataNo & "] " & dt.Rows.Count & "行")
        For Each dr As DataRow In dt.Rows
            Console.WriteLine(String.Format("    {0,-5} {1,-7} ロット{2,3} {3,-9} {4} {5} 数量{6,8:0.##} 金額{7,10:#,##0.##}",
                              CStr(dr("SOUKO_CD")).Trim, CStr(dr("HIN_CD")).Trim, dr("LOT_RENBAN"), CStr(dr("LOT_NO")).Trim,
                              CStr(dr("INOUT_YMD")).Trim, CStr(dr("DENKU_CD")).Trim, dr("SUR"), dr("ZEIOFF")))
        Next
    End Sub
#End Region

#Region "納入先マスタ"
    Private Function RunNounyu() As Boolean
        Dim cls As New CLS_M33_Nounyu(FK01.gcnnMain)
        Dim data As CLS_M33_Nounyu.gtypNounyu = Nothing
        Dim msg As String = ""

        ' The return code of the first read is printed directly, not through Check, so a nonzero
        ' code here does not stop the run.
        Console.WriteLine("納入先 読込(登録前) → " & cls.GetOneNounyu(C_NOUNYU, data, msg))

        ' The record is reset before it is filled, clearing anything the first read may have put
        ' into it.
        data.Initialize()
        data.CD = C_NOUNYU
        data.NM1 = "見本納入先"
        data.RM = "見本"
        data.ADR1 = "東京都千代田区1-1"
        data.INPMAN = FK01.gstrInpMan
        If Not Check("納入先の追加", cls.FncInsert(data, True, msg), msg) Then Return False
        ' The record is read back after each write, so the printed CNTER and address are the
        ' stored ones.
        If Not Check("納入先の読込", cls.GetOneNounyu(C_NOUNYU, data, msg), msg) Then Return False
        Console.WriteLine("  " & data.CD & " " & data.NM1 & " " & data.ADR1 & " CNTER=" & data.CNTER)

        data.ADR1 = "大阪府大阪市2-2"
        data.MNT_YMD = ""
        If Not Check("納入先の変更", cls.FncUpdate(data, True, msg), msg) Then Return False
        If Not Check("納入先の読込", cls.GetOneNounyu(C_NOUNYU, data, msg), msg) Then Return False
        Console.WriteLine("  " & data.CD & " " & data.NM1 & " " & data.ADR1 & " CNTER=" & data.CNTER)

        If Not Check("納入先の削除", cls.FncDelete(C_NOUNYU, True, msg), msg) Then Return False
        ' The read after the delete is printed directly, like the read before the insert.
        Console.WriteLine("納入先 読込(削除後) → " & cls.GetOneNounyu(C_NOUNYU, data, msg))
        Return True
    End Function
#End Region

#Region "仕入先別商品単価マスタ"
    Private Function RunSirskTnk() As Boolean
        Dim cls As New CLS_M55_SirskTnk(FK01.gcnnMain)
        Dim data As CLS_M55_SirskTnk.gtypSirskTnk = Nothing
        Dim msg As String = ""
        ' These three settings are made on the class before its first read.
        cls.m_sirTKA_KAKE_RATE = 100
        cls.m_sirTKA_SYURUI = FKDef.genmSirskTkaSyurui.HyojunSir
        cls.m_sirKNG_HSU_FL = FKDef.genmKngHsuFl.Down

        Console.WriteLine("仕入先別単価 読込(登録前) → " & cls.GetOneSirskTnk(C_SIRSK, C_HIN, data, msg))

        data.Initialize()
        data.SIRSK_CD = C_SIRSK
        data.HIN_CD = C_HIN
        data.SIR_TNK_NUKI = 95D
        ' In both the insert and the update, KOMI is NUKI × 1.1: 95 gives 104.5, and 90 gives 99.
        data.SIR_TNK_KOMI = 104.5D
        data.INPMAN = FK01.gstrInpMan
        If Not Check("仕入先別単価の追加", cls.FncInsert(data, True, msg), msg) Then Return False
        If Not Check("仕入先別単価の読込", cls.GetOneSirskTnk(C_SIRSK, C_HIN, data, msg), msg) Then Return False
        Console.WriteLine("  " & data.SIRSK_CD & " " & data.HIN_CD & " " & data.HIN_RM & " 単価=" & data.SIR_TNK_NUKI.ToString("#,##0.##") & " 標準仕入=" & data.HSIR_TNK_NUKI.ToString("#,##0.##") & " CNTER=" & data.CNTER)

        data.SIR_TNK_NUKI = 90D
        data.SIR_TNK_KOMI = 99D
        If Not Check("仕入先別単価の変更", cls.FncUpdate(data, True, msg), msg) Then Return False
        If Not Check("仕入先別単価の読込", cls.GetOneSirskTnk(C_SIRSK, C_HIN, data, msg), msg) Then Return False
        Console.WriteLine("  " & data.SIRSK_CD & " " & data.HIN_CD & " " & data.HIN_RM & " 単価=" & data.SIR_TNK_NUKI.ToString("#,##0.##") & " 標準仕入=" & data.HSIR_TNK_NUKI.ToString("#,##0.##") & " CNTER=" & data.CNTER)

        ' Unlike CLS_M33_Nounyu, this delete takes the whole record rather than a code.
        If Not Check("仕入先別単価の削除", cls.FncDelete(data, True, msg), msg) Then Return False
        Console.WriteLine("仕入先別単価 読込(削除後) → " & cls.GetOneSirskTnk(C_SIRSK, C_HIN, data, msg))
        Return True
    End Function
#End Region

#Region "見本のマスタ"
    Private Sub PutMasters()
        ' Clears what an earlier run may have left. At this point m_DataNoLst is empty, so only
        ' the master deletes act.
        RemoveMasters()
        For Each cd As String In New String() {C_HIN, C_HIN_LOT}
            ' The product name is "見本商品" plus the code's sixth character onward, so EXHIN1 gives
            ' "見本商品1". Exec adds @KAISYA_CD and @INPMAN.
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, LOT_FL, ZAIKO_YOUHI, HSIR_TNK_NUKI, HSIR_TNK_KOMI, TRK_YMD, MNT_YMD, INPMAN, CNTER) " &
                 "VALUES (@KAISYA_CD, @CD, @NM, @NM, @LOT_FL, 1, 100, 110, GETDATE(), GETDATE(), @INPMAN, 0)",
                 New SqlParameter("@CD", cd), New SqlParameter("@NM", "見本商品" & cd.Substring(5)),
                 New SqlParameter("@LOT_FL", If(cd = C_HIN_LOT, FKDef.genmLotFl.Lot, FKDef.genmLotFl.Normal)))
        Next
    End Sub

    ''' <summary>Takes out what the example put in, also after a run that stopped half way.</summary>
    Private Sub RemoveMasters()
        ' For each recorded slip, rows are removed from the header, the lines, the ledger (only
        ' DEN_BNR_CD '7') and both log tables.
        For Each dataNo As Integer In m_DataNoLst
            For Each tbl As String In New String() {"D41_NYUSYU_HD", "D42_NYUSYU_BD", "R31_SOUKO_HIN", "DR41_NYUSYU_HD_LOG", "DR42_NYUSYU_BD_LOG"}
                Exec("DELETE FROM " & tbl & " WHERE DATA_NO = @DATA_NO AND KAISYA_CD = @KAISYA_CD" & If(tbl = "R31_SOUKO_HIN", " AND DEN_BNR_CD = '7'", ""),
                     New SqlParameter("@DATA_NO", dataNo))
            Next
        Next
        ' The list is cleared so a second call does not repeat those deletes.
        m_DataNoLst.Clear()
        Exec("DELETE FROM M53_SOUKO_HIN WHERE SOUKO_CD LIKE 'EXW%' AND KAISYA_CD = @KAISYA_CD")
        Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'EXHIN%' AND KAISYA_CD = @KAISYA_CD")
        Exec("DELETE FROM M33_NOUNYUSAKI WHERE NOUNYU_CD = @CD AND KAISYA_CD = @KAISYA_CD", New SqlParameter("@CD", C_NOUNYU))
        Exec("DELETE FROM M55_SIRSK_HIN_TNK WHERE SIRSK_CD = @CD AND KAISYA_CD = @KAISYA_CD", New SqlParameter("@CD", C_SIRSK))
    End Sub

    Private Sub Exec(ByVal PI_Sql As String, ByVal ParamArray PI_Prm() As SqlParameter)
        Dim prm As New List(Of SqlParameter)(PI_Prm)
        prm.Add(New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd))
        If PI_Sql.Contains("@INPMAN") Then prm.Add(New SqlParameter("@INPMAN", FK01.gstrInpMan))
        If FK01.gcnnMain.RunSql(PI_Sql, 0, prm.ToArray()) < 0 Then
            Throw New Exception(FK01.gcnnMain.ErrMsg & vbCrLf & PI_Sql)
        End If
    End Sub

    ''' <summary>
    ''' Fills a DataSet through ExecuteAdapter and returns its first table. A negative result
    ''' throws, as in Exec.
    ''' </summary>
    Private Function Query(ByVal PI_Sql As String, ByVal ParamArray PI_Prm() As SqlParameter) As DataTable
        Dim ds As New DataSet
        If FK01.gcnnMain.ExecuteAdapter(PI_Sql, ds, "", PI_Prm) < 0 Then
            Throw New Exception(FK01.gcnnMain.ErrMsg & vbCrLf & PI_Sql)
        End If
        Return ds.Tables(0)
    End Function
#End Region

    ''' <summary>
    ''' Prints the step and its return code, plus the message when the code is nonzero. Only 0
    ''' counts as success.
    ''' </summary>
    Private Function Check(ByVal PI_Syori As String, ByVal PI_Rtn As Integer, ByVal PI_ErrMsg As String) As Boolean
        Console.WriteLine(PI_Syori & " → " & PI_Rtn)
        If PI_Rtn <> 0 Then Console.WriteLine(PI_ErrMsg)
        Return PI_Rtn = 0
    End Function

End Module
