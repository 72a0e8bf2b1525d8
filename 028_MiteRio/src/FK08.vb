' Looks up a price for an item code from several database tables and the item master. It either
' returns the price directly or loads every candidate price into a dialog for the user to pick.
' GetUriTnk and GetSirTnk walk a fixed priority chain and stop at the first nonzero hit:
' quantity-tiered M56 rows, then M54 or M55 rows, then the item master's standard prices scaled by
' a percentage rate. ShowUriTnkBox and ShowSirTnkBox read the same sources but fill every
' candidate into the shared m_FK08Info before opening FRM_FK08. They must first call
' InitializeForUri or InitializeForSir, because those size Rows and clear IsSelected and
' SelectedTnk, which are read back after ShowDialog returns. The private Read_ functions run one
' query each and return 0 for a row, 15 for Com01Err.Inv and -255 otherwise; the public entry
' points return 0 on success and -255 when they stop early, and show any collected error text in a
' message box.
Imports GrapeCity.Win.Editors
Imports GrapeCity.Win.Editors.Fields
Imports System.Runtime.InteropServices
Imports FarPoint.Win.Spread

''' <summary>
''' Being a Module, every member is shared, so m_FK08Info exists once for the whole application and
''' every caller of the Show functions works on the same value.
''' </summary>
Public Module FK08

    ''' <summary>
    ''' Caption of every message box raised in this module, so errors from any entry point appear
    ''' under the same title.
    ''' </summary>
    Private Const C_MODULE_NAME As String = "FK08"

    ''' <summary>
    ''' Shared state between the entry points and FRM_FK08: ShowUriTnkBox and ShowSirTnkBox
    ''' reinitialize it, fill its rows, open the dialog, then read IsSelected and SelectedTnk back.
    ''' Because it is a single module-level structure, only one dialog's data can be held at a time;
    ''' opening a second dialog before the first returns would reinitialize the same value.
    ''' </summary>
    Public m_FK08Info As gtypFK08TnkCalcInfo

    ''' <summary>
    ''' Inputs for the Uri path, passed by value so the caller's copy is untouched. TOKHIN_TANKA_KBN
    ''' gates the tables consulted: at least TokHinTnk enables the M56 tier lookups, and at least
    ''' TokHin enables the M54 lookup. ZeiType picks the _KOMI columns when Komi and the _NUKI
    ''' columns otherwise. TKA_KAKE_RATE is a percentage applied to item-master prices, and
    ''' KNG_HSU_FL is cast to Com07_RoundKbn for the final rounding.
    ''' </summary>
    Public Structure gtypFK08UriTnkArg
        Public TOKSK_CD As String
        Public TKA_SYURUI As genmTokskTkaSyurui
        Public TKA_KAKE_RATE As Integer
        Public ZeiType As FK08ZeiType
        Public TAX_HSU_FL As genmTaxHsuFl
        Public KNG_HSU_FL As genmKngHsuFl
        Public TOKHIN_TANKA_KBN As genmTokhinTankaKbn
        ''' <summary>
        ''' Structure fields cannot have initializers, so a freshly declared argument has
        ''' TKA_KAKE_RATE 0 and TOKSK_CD Nothing. A rate of 0 would turn every scaled master price
        ''' into 0. Call Initialize first to get rate 100, which leaves prices unchanged, plus NUKI
        ''' columns, Down rounding and TokHin gating.
        ''' </summary>
        Public Sub Initialize()
            TOKSK_CD = ""
            TKA_SYURUI = genmTokskTkaSyurui.HyojunUri
            TKA_KAKE_RATE = 100
            ZeiType = FK08ZeiType.Nuki
            TAX_HSU_FL = genmTaxHsuFl.Down
            KNG_HSU_FL = genmKngHsuFl.Down
            TOKHIN_TANKA_KBN = genmTokhinTankaKbn.TokHin
        End Sub
    End Structure

    ''' <summary>
    ''' Inputs for the Sir path, shaped like the Uri arguments. Here SIRHIN_TANKA_KBN at least
    ''' SirHin enables only the M55 lookup, and TKA_SYURUI chooses among the HURI, HSIR and HGEN
    ''' fields of the item master.
    ''' </summary>
    Public Structure gtypFK08SirTnkArg
        Public SIRSK_CD As String
        Public TKA_SYURUI As genmSirskTkaSyurui
        Public TKA_KAKE_RATE As Integer
        Public ZeiType As FK08ZeiType
        Public TAX_HSU_FL As genmTaxHsuFl
        Public KNG_HSU_FL As genmKngHsuFl
        Public SIRHIN_TANKA_KBN As genmSirhinTankaKbn
        ''' <summary>
        ''' Same defaults as the Uri argument: rate 100 so scaling keeps a price unchanged, NUKI
        ''' columns, and Down for both rounding flags.
        ''' </summary>
        Public Sub Initialize()
            SIRSK_CD = ""
            TKA_SYURUI = genmSirskTkaSyurui.HyojunUri
            TKA_KAKE_RATE = 100
            ZeiType = FK08ZeiType.Nuki
            TAX_HSU_FL = genmTaxHsuFl.Down
            KNG_HSU_FL = genmKngHsuFl.Down
            SIRHIN_TANKA_KBN = genmSirhinTankaKbn.SirHin
        End Sub
    End Structure

    ''' <summary>
    ''' Set by InitializeForUri or InitializeForSir to record which row layout, rowIdUri or
    ''' rowIdSir, Rows currently follows.
    ''' </summary>
    Public Enum FK08TnkType
        Uri
        Sir
    End Enum
    ''' <summary>
    ''' Column selector: Komi reads the _KOMI price columns. Every other value, including Nuki,
    ''' reads the _NUKI columns, because the code tests only for Komi.
    ''' </summary>
    Public Enum FK08ZeiType
        Nuki
        Komi
    End Enum
    ''' <summary>
    ''' Reported by GetUriTnk through PO_SourceTable: SurTnk for an M56 tier row, TokHinTnk for an
    ''' M54 row and Hin for an item-master price. None remains when the method stops early, and also
    ''' when the item is missing from the master; in that case the price is 0 but the return code is
    ''' still 0.
    ''' </summary>
    Public Enum FK08GetUriTnk_SorceTable
        None
        Hin
        TokHinTnk
        SurTnk
    End Enum
    ''' <summary>
    ''' Its only member, TrkTnk, has the value 0, matching InitColIdx, which every branch in this
    ''' module sets to 0.
    ''' </summary>
    Public Enum FK08ColIdx
        TrkTnk
    End Enum

    ''' <summary>
    ''' One selectable price cell. Kin is stored already rounded. IsUseKakeRate is set only on the
    ''' item-master rows, copying the item's rate permission, while rows filled from M54, M55 or M56
    ''' keep the False set by Initialize.
    ''' </summary>
    Public Structure gtypFK08TnkInfo
        Public Kin As Decimal
        Public IsUseKakeRate As Boolean
        Public CanSelect As Boolean
        Public Sub Initialize()
            Kin = 0
            IsUseKakeRate = False
            CanSelect = False
        End Sub
    End Structure

    ''' <summary>
    ''' One dialog row. Title is set by the Initialize methods, IsVisible starts False and is
    ''' switched on per row, and Initialize also resets the nested TrkTnk so a reused row loses any
    ''' previous price.
    ''' </summary>
    Public Structure gtypFK08RowInfo
        Public Title As String
        Public IsVisible As Boolean
        Public TrkTnk As gtypFK08TnkInfo
        Public Sub Initialize()
            Title = ""
            IsVisible = False
            TrkTnk.Initialize()
        End Sub
    End Structure
    ''' <summary>
    ''' Holds everything the price dialog needs and returns. The Show functions copy in the pricing
    ''' context (TnkType, ZeiType, TANKA_FL, TKA_KAKE_RATE, KNG_HSU_FL). Rows holds one entry per
    ''' layout row, InitRowIdx and InitColIdx name the starting cell, and SelectedTnk and IsSelected
    ''' carry the outcome back. Rows is an array, so copying this structure copies only the array
    ''' reference, and both copies share the same rows.
    ''' </summary>
    Public Structure gtypFK08TnkCalcInfo

        Public TnkType As FK08TnkType
        Public ZeiType As FK08ZeiType
        Public TANKA_FL As genmTankaFl
        Public YoteiSur As String
        Public UriRuiSur As String
        Public TKA_KAKE_RATE As Integer
        Public KNG_HSU_FL As genmKngHsuFl

        ''' <summary>
        ''' Indexed by rowIdUri or rowIdSir cast to Integer. The length is the chosen enum's RowCnt,
        ''' so an index is valid only for the layout picked by the last Initialize call. Because
        ''' Rows is an array, With on an element edits the stored element in place.
        ''' </summary>
        Public Rows() As gtypFK08RowInfo
        ''' <summary>
        ''' Starts at 0, which is URI_TNK1 in the Uri layout and HURI_TNK in the Sir layout. Later
        ''' lookups move it to the most specific nonzero price.
        ''' </summary>
        Public InitRowIdx As Integer
        Public InitColIdx As Integer

        ''' <summary>
        ''' Outcome fields: the Show functions pass SelectedTnk to their output parameter only when
        ''' IsSelected is True, and return 100 otherwise.
        ''' </summary>
        Public SelectedTnk As Decimal
        Public IsSelected As Boolean
        ''' <summary>
        ''' Becomes True in ShowUriTnkBox when an M54 row carries a nonzero rate, at the same moment
        ''' TKA_KAKE_RATE is replaced by that rate.
        ''' </summary>
        Public TokKakeRate As Boolean

        ''' <summary>
        ''' Prepares the eight-row Uri layout and clears the selection state. It must run before any
        ''' row is filled, because ReDim without Preserve discards the earlier array and everything
        ''' in it.
        ''' </summary>
        Public Sub InitializeForUri(ByVal PI_TankaFl As genmTankaFl)

            TnkType = FK08TnkType.Uri
            ZeiType = FK08ZeiType.Nuki
            TANKA_FL = PI_TankaFl
            YoteiSur = ""
            UriRuiSur = ""
            TKA_KAKE_RATE = 100
            KNG_HSU_FL = genmKngHsuFl.Down

            ' RowCnt follows the last real row, so its value equals the row count. With URI_TNK1 =
            ' 0 through T_N_H_SUR_TNK = 7, RowCnt is 8 and ReDim Rows(7) creates indexes 0 to 7. A
            ' new row must be added before RowCnt, or it gets no slot.
            Const ROW_COUNT As Integer = CInt(rowIdUri.RowCnt)
            ReDim Rows(ROW_COUNT - 1)

            ' The four numbered rows get a title and become visible only for parSur and parJur.
            ' For parCase or any other flag they stay hidden with an empty title, although
            ' ShowUriTnkBox may still fill their prices for flags other than parCase.
            With Rows(rowIdUri.URI_TNK1)
                .Initialize()
                Select Case PI_TankaFl
                    Case genmTankaFl.parSur
                        .Title = "売上単価1"
                        .IsVisible = True
                    Case genmTankaFl.parJur
                        .Title = "売上重量単価1"
                        .IsVisible = True
                End Select
            End With
            With Rows(rowIdUri.URI_TNK2)
                .Initialize()
                Select Case PI_TankaFl
                    Case genmTankaFl.parSur
                        .Title = "売上単価2"
                        .IsVisible = True
                    Case genmTankaFl.parJur
                        .Title = "売上重量単価2"
                        .IsVisible = True
                End Select
            End With
            With Rows(rowIdUri.URI_TNK3)
                .Initialize()
                Select Case PI_TankaFl
                    Case genmTankaFl.parSur
                        .Title = "売上単価3"
                        .IsVisible = True
                    Case genmTankaFl.parJur
                        .Title = "売上重量単価3"
                        .IsVisible = True
                End Select
            End With
            With Rows(rowIdUri.URI_TNK4)
                .Initialize()
                Select Case PI_TankaFl
                    Case genmTankaFl.parSur
                        .Title = "売上単価4"
                        .IsVisible = True
                    Case genmTankaFl.parJur
                        .Title = "売上重量単価4"
                        .IsVisible = True
                End Select
            End With
            ' The standard row is visible for every flag. Its title is set only for parSur,
            ' parCase and parJur, and stays empty for any other flag.
            With Rows(rowIdUri.HURI_TNK)
                .Initialize()
                Select Case PI_TankaFl
                    Case genmTankaFl.parSur
                        .Title = "標準売上単価"
                    Case genmTankaFl.parCase
                        .Title = "標準売上ケース単価"
                    Case genmTankaFl.parJur
                        .Title = "標準売上重量単価"
                End Select
                .IsVisible = True
            End With
            ' The M54 row and both M56 rows start hidden; ShowUriTnkBox makes each one visible
            ' only when its table returns a row. Their titles switch only on parCase, so parSur
            ' and parJur share the same wording.
            With Rows(rowIdUri.T_H_TNK)
                .Initialize()
                If PI_TankaFl = genmTankaFl.parCase Then
                    .Title = "得意先商品別ケース単価"
                Else
                    .Title = "得意先商品別単価"
                End If
            End With
            With Rows(rowIdUri.T_H_SUR_TNK)
                .Initialize()
                If PI_TankaFl = genmTankaFl.parCase Then
                    .Title = "数量別ケース単価(納入先無)"
                Else
                    .Title = "数量別単価(納入先無)"
                End If
            End With
            With Rows(rowIdUri.T_N_H_SUR_TNK)
                .Initialize()
                If PI_TankaFl = genmTankaFl.parCase Then
                    .Title = "数量別ケース単価(納入先有)"
                Else
                    .Title = "数量別単価(納入先有)"
                End If
            End With

            ' Clearing IsSelected and SelectedTnk lets ShowUriTnkBox return 100 when the dialog
            ' closes without a choice, rather than passing on a price left over from an earlier
            ' dialog.
            InitRowIdx = 0
            InitColIdx = 0
            SelectedTnk = 0
            IsSelected = False
            TokKakeRate = False

        End Sub

        ''' <summary>
        ''' Prepares the four-row Sir layout. HURI_TNK, HSIR_TNK and HGEN_TNK are visible from the
        ''' start, while S_H_TNK waits for an M55 row. Titles depend only on whether the flag is
        ''' parCase.
        ''' </summary>
        Public Sub InitializeForSir(ByVal PI_TankaFl As genmTankaFl)

            TnkType = FK08TnkType.Sir
            ZeiType = FK08ZeiType.Nuki
            TANKA_FL = PI_TankaFl
            YoteiSur = ""
            UriRuiSur = ""
            TKA_KAKE_RATE = 100
            KNG_HSU_FL = genmKngHsuFl.Down

            ' Same sizing rule as the Uri layout: RowCnt is 4 here, so Rows covers indexes 0 to 3.
            Const ROW_COUNT As Integer = CInt(rowIdSir.RowCnt)
            ReDim Rows(ROW_COUNT - 1)

            With Rows(rowIdSir.HURI_TNK)
                .Initialize()
                If PI_TankaFl = genmTankaFl.parCase Then
                    .Title = "標準売上ケース単価"
                Else
                    .Title = "標準売上単価"
                End If
                .IsVisible = True
            End With
            With Rows(rowIdSir.HSIR_TNK)
                .Initialize()
                If PI_TankaFl = genmTankaFl.parCase Then
                    .Title = "標準仕入ケース単価"
                Else
                    .Title = "標準仕入単価"
                End If
                .IsVisible = True
            End With
            With Rows(rowIdSir.HGEN_TNK)
                .Initialize()
                If PI_TankaFl = genmTankaFl.parCase Then
                    .Title = "標準原価ケース単価"
                Else
                    .Title = "標準原価単価"
                End If
                .IsVisible = True
            End With
            ' Stays hidden until ShowSirTnkBox finds an M55 row for SIRSK_CD and the item.
            With Rows(rowIdSir.S_H_TNK)
                .Initialize()
                If PI_TankaFl = genmTankaFl.parCase Then
                    .Title = "仕入先商品別ケース単価"
                Else
                    .Title = "仕入先商品別単価"
                End If
            End With

            InitRowIdx = 0
            InitColIdx = 0
            SelectedTnk = 0
            IsSelected = False
            TokKakeRate = False

        End Sub


    End Structure

    ''' <summary>
    ''' Scratch result shared by the three Read_ functions. Each read calls Initialize first, so any
    ''' field a query does not return stays 0. Only the M54 read fills M54_KAKE_RATE, and the
    ''' TRK_TNK pair holds URI_TNK_* or SIR_TNK_* values depending on the table.
    ''' </summary>
    Private Structure typMstTnk
        Public M54_KAKE_RATE As Integer
        Public TRK_TNK_NUKI As Decimal
        Public TRK_TNK_KOMI As Decimal
        Public Sub Initialize()
            M54_KAKE_RATE = 0
            TRK_TNK_NUKI = 0
            TRK_TNK_KOMI = 0
        End Sub
    End Structure

    ''' <summary>
    ''' Row order of the Uri dialog layout. The values double as indexes into Rows and are used only
    ''' by the dialog path, never by GetUriTnk.
    ''' </summary>
    Private Enum rowIdUri
        URI_TNK1 = 0
        URI_TNK2
        URI_TNK3
        URI_TNK4
        HURI_TNK
        T_H_TNK
        T_H_SUR_TNK
        T_N_H_SUR_TNK
        ''' <summary>
        ''' 行数 
        ''' </summary>
        RowCnt
    End Enum

    ''' <summary>
    ''' Row order of the Sir dialog layout; the values index Rows in the same way as rowIdUri.
    ''' </summary>
    Private Enum rowIdSir
        HURI_TNK = 0
        HSIR_TNK
        HGEN_TNK
        S_H_TNK
        ''' <summary>
        ''' 行数 
        ''' </summary>
        RowCnt
    End Enum


    ''' <summary>
    ''' 売上単価取得
    ''' </summary>
    ''' <param name="PI_UriSur">売上数量（マイナス指定可能）</param>
    ''' <remarks> 
    ''' 更新履歴：2018/04/16 
    ''' </remarks>
    Public Function GetUriTnk(ByVal PI_UriTnkArg As gtypFK08UriTnkArg, _
                              ByVal PI_NounyuCd As String, _
                              ByVal PI_HinCd As String, _
                              ByVal PI_TankaFl As genmTankaFl, _
                              ByVal PI_UriSur As Decimal, _
                              ByVal PI_CaseSur As Decimal, _
                              ByRef PO_UriTnk As Decimal, _
                              ByRef PO_SourceTable As FK08GetUriTnk_SorceTable, _
                              Optional ByVal PI_KakerituYouhi As genmKakerituYouhi = genmKakerituYouhi.Need) As Integer

        Dim WW_HinErrNo As Integer

        ' Starts as -255 so any Exit Try or exception leaves a failure code; 0 is set only after a
        ' price is chosen and rounded. The chain stops at the first source that yields a usable
        ' price: M56 with PI_NounyuCd, M56 with the blank code, M54, then the item master.
        GetUriTnk = -255

        Dim WW_ErrMsg As String = ""

        Dim WW_HinSearched As Boolean = False
        Dim WW_Flag As Boolean = False
        Dim WW_UriSyouTnk As Decimal = 0
        ' Percentage applied to item-master prices. 100 leaves a price unchanged, e.g. 1200 * 100
        ' / 100 = 1200, and 85 gives 1200 * 85 / 100 = 1020 before rounding.
        Dim WW_KakeRate As Integer = 100
        ' Holds a nonzero M54 KAKE_RATE until the item-master step, where it replaces WW_KakeRate;
        ' 0 means no override.
        Dim WW_TokKakeRate As Integer = 0
        Dim WW_KakePermit As Boolean = True
        Dim WW_MSTTnk As typMstTnk = New typMstTnk

        Try

            ' Outputs are reset first, so a failure yields price 0 and source None rather than the
            ' caller's previous values.
            PO_UriTnk = 0
            PO_SourceTable = FK08GetUriTnk_SorceTable.None

            ' With parCase the case quantity takes over. PI_UriSur is ByVal, so the caller's
            ' variable is untouched, and Read_M56_T_N_HIN_SUR_TNK also picks PI_CaseSur for
            ' parCase, so the tier query sees the same number either way.
            If PI_TankaFl = genmTankaFl.parCase Then
                '数量をケース数量に置き換える
                PI_UriSur = PI_CaseSur
            End If

            '掛率適用有無を取得
            If IsNothing(PI_KakerituYouhi) Then
                WW_HinErrNo = FK02.FK02_Search_Hin(PI_HinCd, False, FK02.FK02Siyokbn.SiyoAll, "", "", "", 0, 0, 0, "", 0, 0, 0, 0)
                If WW_HinErrNo = 0 Then
                    If FK02.gusrFK02_Hin.KAKERITU_YOUHI = genmKakerituYouhi.NotNeed Then
                        WW_KakePermit = False
                    End If
                End If
                WW_HinSearched = True
            Else
                If PI_KakerituYouhi = genmKakerituYouhi.NotNeed Then
                    WW_KakePermit = False
                End If
            End If

            ' The argument's rate is taken only when a rate is permitted. With NotNeed,
            ' WW_KakeRate stays 100, though a rate found in M54 later can still replace it.
            If WW_KakePermit Then
                WW_KakeRate = PI_UriTnkArg.TKA_KAKE_RATE
            End If

            '数量別単価での検索結果
            If PI_UriTnkArg.TOKHIN_TANKA_KBN >= genmTokhinTankaKbn.TokHinTnk Then 'かつ得意先商品別単価を優先売上単価として採用する場合

                '納入先商品数量別単価（納入先コード指定あり）
                If WW_Flag = False And Trim(PI_NounyuCd) <> "" Then
                    ' First source: an M56 tier row for TOKSK_CD, PI_NounyuCd and the item, tried
                    ' only when PI_NounyuCd is not blank (Trim of Nothing is also empty). A zero
                    ' price in the chosen column is treated as no price, so the chain continues
                    ' even though a row exists.
                    Select Case Read_M56_T_N_HIN_SUR_TNK(PI_UriTnkArg.TOKSK_CD, PI_NounyuCd, PI_HinCd, PI_TankaFl, PI_UriSur, PI_CaseSur, WW_MSTTnk, WW_ErrMsg)
                        Case 0
                            If PI_UriTnkArg.ZeiType = FK08ZeiType.Komi Then
                                If WW_MSTTnk.TRK_TNK_KOMI <> 0 Then
                                    '採用
                                    WW_UriSyouTnk = WW_MSTTnk.TRK_TNK_KOMI
                                    PO_SourceTable = FK08GetUriTnk_SorceTable.SurTnk
                                    WW_Flag = True
                                End If
                            Else
                                If WW_MSTTnk.TRK_TNK_NUKI <> 0 Then
                                    '採用
                                    WW_UriSyouTnk = WW_MSTTnk.TRK_TNK_NUKI
                                    PO_SourceTable = FK08GetUriTnk_SorceTable.SurTnk
                                    WW_Flag = True
                                End If
                            End If
                        ' 15 means no row, and the chain continues. Any other code, such as -255
                        ' from a failed query, ends the method with -255 and shows the message
                        ' that the read wrote into WW_ErrMsg.
                        Case 15
                            '該当データが無い場合は何もしない
                        Case Else
                            Exit Try
                    End Select
                End If

                '取得単価が，納入先商品別得意先別ではない（納入先コードは未指定）
                If WW_Flag = False Then
                    ' Second source: the same tier table with NOUNYU_CD set to 14 spaces. It is
                    ' used when PI_NounyuCd was blank or gave no nonzero price.
                    Select Case Read_M56_T_N_HIN_SUR_TNK(PI_UriTnkArg.TOKSK_CD, Space(14), PI_HinCd, PI_TankaFl, PI_UriSur, PI_CaseSur, WW_MSTTnk, WW_ErrMsg)
                        Case 0
                            If PI_UriTnkArg.ZeiType = FK08ZeiType.Komi Then
                                If WW_MSTTnk.TRK_TNK_KOMI <> 0 Then
                                    '採用
                                    WW_UriSyouTnk = WW_MSTTnk.TRK_TNK_KOMI
                                    PO_SourceTable = FK08GetUriTnk_SorceTable.SurTnk
                                    WW_Flag = True
                                End If
                            Else
                                If WW_MSTTnk.TRK_TNK_NUKI <> 0 Then
                                    '採用
                                    WW_UriSyouTnk = WW_MSTTnk.TRK_TNK_NUKI
                                    PO_SourceTable = FK08GetUriTnk_SorceTable.SurTnk
                                    WW_Flag = True
                                End If
                            End If
                        Case 15
                            '該当データが無い場合は何もしない
                        Case Else
                            Exit Try
                    End Select
                End If

            End If

            '得意先別商品単価での検索結果（商品別単価を優先売上単価として採用または取得できなかった場合）
            If PI_UriTnkArg.TOKHIN_TANKA_KBN >= genmTokhinTankaKbn.TokHin Then
                ' M54 is read only when nothing has been adopted so far, and only when
                ' TOKHIN_TANKA_KBN is at least TokHin.
                If WW_Flag = False Then
                    Select Case Read_M54_TOKSK_HIN_TNK(PI_UriTnkArg.TOKSK_CD, PI_HinCd, PI_TankaFl, WW_MSTTnk, WW_ErrMsg)
                        Case 0
                            If PI_UriTnkArg.ZeiType = FK08ZeiType.Komi Then
                                ' An M54 row leads to one of three outcomes. Price and rate both
                                ' 0: the row is ignored. Rate 0 with a nonzero price: the price is
                                ' adopted. Nonzero rate: the rate is remembered and the row's
                                ' price is not used at all. For example, price 500 with rate 90
                                ' skips the 500 and later yields 1000 * 90 / 100 = 900 if the
                                ' master price is 1000.
                                If WW_MSTTnk.TRK_TNK_KOMI = 0 And WW_MSTTnk.M54_KAKE_RATE = 0 Then
                                    '取得しない
                                Else
                                    If WW_MSTTnk.M54_KAKE_RATE = 0 Then
                                        '採用
                                        WW_UriSyouTnk = WW_MSTTnk.TRK_TNK_KOMI
                                        PO_SourceTable = FK08GetUriTnk_SorceTable.TokHinTnk
                                        WW_Flag = True
                                    Else
                                        WW_TokKakeRate = WW_MSTTnk.M54_KAKE_RATE
                                    End If
                                End If
                            Else
                                If WW_MSTTnk.TRK_TNK_NUKI = 0 And WW_MSTTnk.M54_KAKE_RATE = 0 Then
                                    '取得しない
                                Else
                                    If WW_MSTTnk.M54_KAKE_RATE = 0 Then
                                        '採用
                                        WW_UriSyouTnk = WW_MSTTnk.TRK_TNK_NUKI
                                        PO_SourceTable = FK08GetUriTnk_SorceTable.TokHinTnk
                                        WW_Flag = True
                                    Else
                                        WW_TokKakeRate = WW_MSTTnk.M54_KAKE_RATE
                                    End If
                                End If
                            End If
                        Case 15
                            '該当データが無い場合は何もしない
                        Case Else
                            Exit Try
                    End Select
                End If
            End If

            '標準単価採用(優先売上単価取得不可)
            If WW_Flag = False Then
                ' A remembered M54 rate overrides both the argument rate and the NotNeed setting.
                ' With WW_KakeRate 100 and an M54 rate of 80, a master price of 1500 becomes 1500
                ' * 80 / 100 = 1200.
                If WW_TokKakeRate <> 0 Then
                    '得意先掛率
                    WW_KakeRate = WW_TokKakeRate
                End If

                ' WW_HinSearched avoids a second item-master search when the rate check already
                ' searched; in that case WW_HinErrNo still holds the first result.
                If WW_HinSearched = False Then
                    WW_HinErrNo = FK02.FK02_Search_Hin(PI_HinCd, False, FK02.FK02Siyokbn.SiyoAll, "", "", "", 0, 0, 0, "", 0, 0, 0, 0)
                End If

                ' On 0 the code reads FK02.gusrFK02_Hin, relying on it holding the record from the
                ' search just made; no other FK02 search may run in between.
                Select Case WW_HinErrNo
                    Case 0
                        Select Case PI_TankaFl
                            ' Case pricing always takes the HURI_CASE price, whatever TKA_SYURUI
                            ' says; only the choice between the KOMI and NUKI columns changes.
                            Case genmTankaFl.parCase
                                If PI_UriTnkArg.ZeiType = FK08ZeiType.Komi Then
                                    Select Case PI_UriTnkArg.TKA_SYURUI
                                        Case genmTokskTkaSyurui.HyojunUri
                                            'とくいてんにあわせて、掛率適用
                                    End Select
                                    WW_UriSyouTnk = FK02.gusrFK02_Hin.HURI_CASE_TNK_KOMI * WW_KakeRate / 100
                                Else
                                    Select Case PI_UriTnkArg.TKA_SYURUI
                                        Case genmTokskTkaSyurui.HyojunUri
                                            'とくいてんにあわせて、掛率適用
                                    End Select
                                    WW_UriSyouTnk = FK02.gusrFK02_Hin.HURI_CASE_TNK_NUKI * WW_KakeRate / 100
                                End If
                                PO_SourceTable = FK08GetUriTnk_SorceTable.Hin
                                WW_Flag = True
                            ' Weight pricing picks HURI_JUR for HyojunUri, or one of URI_JUR_TNK1
                            ' to 4. A TKA_SYURUI outside these five leaves the price at 0 while
                            ' still marking the source as Hin and ending the chain.
                            Case genmTankaFl.parJur
                                If PI_UriTnkArg.ZeiType = FK08ZeiType.Komi Then
                                    Select Case PI_UriTnkArg.TKA_SYURUI
                                        Case genmTokskTkaSyurui.HyojunUri
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.HURI_JUR_TNK_KOMI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka1
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_JUR_TNK1_KOMI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka2
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_JUR_TNK2_KOMI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka3
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_JUR_TNK3_KOMI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka4
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_JUR_TNK4_KOMI * WW_KakeRate / 100
                                    End Select
                                Else
                                    Select Case PI_UriTnkArg.TKA_SYURUI
                                        Case genmTokskTkaSyurui.HyojunUri
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.HURI_JUR_TNK_NUKI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka1
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_JUR_TNK1_NUKI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka2
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_JUR_TNK2_NUKI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka3
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_JUR_TNK3_NUKI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka4
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_JUR_TNK4_NUKI * WW_KakeRate / 100
                                    End Select
                                End If
                                PO_SourceTable = FK08GetUriTnk_SorceTable.Hin
                                WW_Flag = True
                            ' Every other flag, including parSur, uses the plain HURI_TNK or
                            ' URI_TNK1 to 4 prices, with the same five-way choice and the same 0
                            ' for an unmatched TKA_SYURUI.
                            Case Else
                                '標準単価採用(優先売上単価取得不可)
                                If PI_UriTnkArg.ZeiType = FK08ZeiType.Komi Then
                                    Select Case PI_UriTnkArg.TKA_SYURUI
                                        Case genmTokskTkaSyurui.HyojunUri
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.HURI_TNK_KOMI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka1
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_TNK1_KOMI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka2
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_TNK2_KOMI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka3
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_TNK3_KOMI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka4
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_TNK4_KOMI * WW_KakeRate / 100
                                    End Select
                                Else
                                    Select Case PI_UriTnkArg.TKA_SYURUI
                                        Case genmTokskTkaSyurui.HyojunUri
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.HURI_TNK_NUKI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka1
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_TNK1_NUKI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka2
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_TNK2_NUKI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka3
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_TNK3_NUKI * WW_KakeRate / 100
                                        Case genmTokskTkaSyurui.UriTka4
                                            WW_UriSyouTnk = FK02.gusrFK02_Hin.URI_TNK4_NUKI * WW_KakeRate / 100
                                    End Select
                                End If
                                PO_SourceTable = FK08GetUriTnk_SorceTable.Hin
                                WW_Flag = True
                        End Select
                    ' An item missing from the master is not an error: the price becomes 0,
                    ' PO_SourceTable stays None and the method still returns 0.
                    Case 15
                        WW_UriSyouTnk = 0
                        WW_Flag = True
                    ' Any other search result ends with -255; no message is added here, so nothing
                    ' is shown unless one was already collected.
                    Case Else
                        Exit Try
                End Select
            End If

            ' Every source goes through the same COM07_RoundDecimal call with
            ' gKetaTANKA_SYOSU_DISP and the argument's KNG_HSU_FL. CType between two enums
            ' converts by underlying value, so genmKngHsuFl and Com07_RoundKbn must keep matching
            ' numbers.
            WW_UriSyouTnk = COM07_RoundDecimal(WW_UriSyouTnk, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)

            PO_UriTnk = WW_UriSyouTnk

            GetUriTnk = 0

        Catch ex As Exception

            ' Frame 0 of a new StackTrace is this method, so the message ends with the module type
            ' and method name. The Finally block then shows it, and the return code stays -255.
            Dim stTrace As New StackTrace()
            Dim stFrame As StackFrame = stTrace.GetFrame(0)
            WW_ErrMsg = ex.Message & vbCrLf & vbCrLf & stFrame.GetMethod.ReflectedType.ToString & vbCrLf & stFrame.GetMethod.Name

        Finally
            ' Runs after Exit Try as well, so an error a Read_ function wrote into WW_ErrMsg is
            ' shown here. A no-row result leaves the message empty, so nothing is shown.
            If WW_ErrMsg <> "" Then MessageBox.Show(WW_ErrMsg, C_MODULE_NAME, Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Function

    ''' <summary>
    ''' 単価計算ダイアログ表示
    ''' </summary>
    Public Function ShowUriTnkBox(ByRef PI_OwnerForm As Form, _
                                  ByVal PI_UriTnkArg As gtypFK08UriTnkArg, _
                                  ByVal PI_NounyuCd As String, _
                                  ByVal PI_HinCd As String, _
                                  ByVal PI_TankaFl As genmTankaFl, _
                                  ByVal PI_UriSur As Decimal, _
                                  ByVal PI_CaseSur As Decimal, _
                                  ByRef PO_UriTnk As Decimal) As Integer

        ' Returns 0 with PO_UriTnk set when the dialog ends with a selection, 100 when it ends
        ' without one, and -255 when setup or a read fails. Unlike GetUriTnk, every source is read
        ' and shown; the most specific nonzero price decides only the starting row.
        ShowUriTnkBox = -255

        Dim WW_ErrMsg As String = ""
        Dim WW_ReadErrNo As Integer
        Dim WW_MSTTnk As typMstTnk = New typMstTnk
        Dim WW_KakePermit As Boolean = True

        ' Declared outside the Try so the Finally block can dispose the form if an exception
        ' occurs between creating it and the normal Dispose.
        Dim WW_FRM_FK08 As FRM_FK08 = Nothing

        Try

            PO_UriTnk = 0

            '戻り値クリア
            m_FK08Info.InitializeForUri(PI_TankaFl)

            ' Copied after InitializeForUri, which would otherwise leave them at Nuki, 100 and
            ' Down.
            m_FK08Info.ZeiType = PI_UriTnkArg.ZeiType
            m_FK08Info.TKA_KAKE_RATE = PI_UriTnkArg.TKA_KAKE_RATE
            m_FK08Info.KNG_HSU_FL = PI_UriTnkArg.KNG_HSU_FL

            ' The item search is mandatory here. Code 15 ends with a message that the dialog
            ' cannot be shown, and any other nonzero code ends with -255 and no message from this
            ' module. Unlike GetUriTnk, the rate permission always comes from the item's
            ' KAKERITU_YOUHI.
            WW_ReadErrNo = FK02.FK02_Search_Hin(PI_HinCd, False, FK02.FK02Siyokbn.SiyoAll, "", "", "", 0, 0, 0, "", 0, 0, 0, 0)
            If WW_ReadErrNo = 0 Then
                '掛率適用有無を取得
                If FK02.gusrFK02_Hin.KAKERITU_YOUHI = genmKakerituYouhi.NotNeed Then
                    WW_KakePermit = False
                End If

                ' Each branch rounds the master price the same way GetUriTnk does but applies no
                ' rate to the stored Kin. IsUseKakeRate records whether a rate may be applied to
                ' that row.
                Select Case PI_TankaFl
                    Case genmTankaFl.parCase
                        With m_FK08Info
                            If PI_UriTnkArg.ZeiType = FK08ZeiType.Komi Then
                                With .Rows(rowIdUri.HURI_TNK).TrkTnk                             '標準売上単価(WI_HTka)
                                    .Kin = FK02.gusrFK02_Hin.HURI_CASE_TNK_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                ' With parCase only the standard row receives a price, so it is
                                ' the starting row for every TKA_SYURUI.
                                Select Case PI_UriTnkArg.TKA_SYURUI
                                    Case Else
                                        .InitRowIdx = rowIdUri.HURI_TNK
                                        .InitColIdx = 0
                                End Select
                            Else
                                With .Rows(rowIdUri.HURI_TNK).TrkTnk                             '標準売上単価(WI_HTka)
                                    .Kin = FK02.gusrFK02_Hin.HURI_CASE_TNK_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                Select Case PI_UriTnkArg.TKA_SYURUI
                                    Case Else
                                        .InitRowIdx = rowIdUri.HURI_TNK
                                        .InitColIdx = 0
                                End Select
                            End If
                        End With
                    ' Weight pricing fills all five master rows from the JUR fields; TKA_SYURUI
                    ' then chooses which of them starts selected.
                    Case genmTankaFl.parJur
                        With m_FK08Info
                            If PI_UriTnkArg.ZeiType = FK08ZeiType.Komi Then
                                With .Rows(rowIdUri.URI_TNK1).TrkTnk                             '売上単価1(WI_Tka1)
                                    .Kin = FK02.gusrFK02_Hin.URI_JUR_TNK1_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.URI_TNK2).TrkTnk                             '売上単価2(WI_Tka2)
                                    .Kin = FK02.gusrFK02_Hin.URI_JUR_TNK2_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.URI_TNK3).TrkTnk                             '売上単価3(WI_Tka3)
                                    .Kin = FK02.gusrFK02_Hin.URI_JUR_TNK3_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.URI_TNK4).TrkTnk                             '売上単価4(WI_Tka4)
                                    .Kin = FK02.gusrFK02_Hin.URI_JUR_TNK4_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.HURI_TNK).TrkTnk                             '標準売上単価(WI_HTka)
                                    .Kin = FK02.gusrFK02_Hin.HURI_JUR_TNK_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                ' An unmatched TKA_SYURUI leaves InitRowIdx at 0, which is
                                ' URI_TNK1 in this layout.
                                Select Case PI_UriTnkArg.TKA_SYURUI
                                    Case genmTokskTkaSyurui.HyojunUri
                                        .InitRowIdx = rowIdUri.HURI_TNK
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka1
                                        .InitRowIdx = rowIdUri.URI_TNK1
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka2
                                        .InitRowIdx = rowIdUri.URI_TNK2
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka3
                                        .InitRowIdx = rowIdUri.URI_TNK3
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka4
                                        .InitRowIdx = rowIdUri.URI_TNK4
                                        .InitColIdx = 0
                                End Select
                            Else
                                With .Rows(rowIdUri.URI_TNK1).TrkTnk                             '売上単価1(WI_Tka1)
                                    .Kin = FK02.gusrFK02_Hin.URI_JUR_TNK1_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.URI_TNK2).TrkTnk                             '売上単価2(WI_Tka2)
                                    .Kin = FK02.gusrFK02_Hin.URI_JUR_TNK2_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.URI_TNK3).TrkTnk                             '売上単価3(WI_Tka3)
                                    .Kin = FK02.gusrFK02_Hin.URI_JUR_TNK3_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.URI_TNK4).TrkTnk                             '売上単価4(WI_Tka4)
                                    .Kin = FK02.gusrFK02_Hin.URI_JUR_TNK4_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.HURI_TNK).TrkTnk                             '標準売上単価(WI_HTka)
                                    .Kin = FK02.gusrFK02_Hin.HURI_JUR_TNK_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                Select Case PI_UriTnkArg.TKA_SYURUI
                                    Case genmTokskTkaSyurui.HyojunUri
                                        .InitRowIdx = rowIdUri.HURI_TNK
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka1
                                        .InitRowIdx = rowIdUri.URI_TNK1
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka2
                                        .InitRowIdx = rowIdUri.URI_TNK2
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka3
                                        .InitRowIdx = rowIdUri.URI_TNK3
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka4
                                        .InitRowIdx = rowIdUri.URI_TNK4
                                        .InitColIdx = 0
                                End Select
                            End If
                        End With
                    ' Every other flag, including parSur, fills the same five rows from the plain
                    ' price fields and picks the starting row the same way.
                    Case Else
                        With m_FK08Info
                            If PI_UriTnkArg.ZeiType = FK08ZeiType.Komi Then
                                With .Rows(rowIdUri.URI_TNK1).TrkTnk                             '売上単価1(WI_Tka1)
                                    .Kin = FK02.gusrFK02_Hin.URI_TNK1_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.URI_TNK2).TrkTnk                             '売上単価2(WI_Tka2)
                                    .Kin = FK02.gusrFK02_Hin.URI_TNK2_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.URI_TNK3).TrkTnk                             '売上単価3(WI_Tka3)
                                    .Kin = FK02.gusrFK02_Hin.URI_TNK3_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.URI_TNK4).TrkTnk                             '売上単価4(WI_Tka4)
                                    .Kin = FK02.gusrFK02_Hin.URI_TNK4_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.HURI_TNK).TrkTnk                             '標準売上単価(WI_HTka)
                                    .Kin = FK02.gusrFK02_Hin.HURI_TNK_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                Select Case PI_UriTnkArg.TKA_SYURUI
                                    Case genmTokskTkaSyurui.HyojunUri
                                        .InitRowIdx = rowIdUri.HURI_TNK
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka1
                                        .InitRowIdx = rowIdUri.URI_TNK1
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka2
                                        .InitRowIdx = rowIdUri.URI_TNK2
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka3
                                        .InitRowIdx = rowIdUri.URI_TNK3
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka4
                                        .InitRowIdx = rowIdUri.URI_TNK4
                                        .InitColIdx = 0
                                End Select
                            Else
                                With .Rows(rowIdUri.URI_TNK1).TrkTnk                             '売上単価1(WI_Tka1)
                                    .Kin = FK02.gusrFK02_Hin.URI_TNK1_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.URI_TNK2).TrkTnk                             '売上単価2(WI_Tka2)
                                    .Kin = FK02.gusrFK02_Hin.URI_TNK2_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.URI_TNK3).TrkTnk                             '売上単価3(WI_Tka3)
                                    .Kin = FK02.gusrFK02_Hin.URI_TNK3_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.URI_TNK4).TrkTnk                             '売上単価4(WI_Tka4)
                                    .Kin = FK02.gusrFK02_Hin.URI_TNK4_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdUri.HURI_TNK).TrkTnk                             '標準売上単価(WI_HTka)
                                    .Kin = FK02.gusrFK02_Hin.HURI_TNK_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                Select Case PI_UriTnkArg.TKA_SYURUI
                                    Case genmTokskTkaSyurui.HyojunUri
                                        .InitRowIdx = rowIdUri.HURI_TNK
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka1
                                        .InitRowIdx = rowIdUri.URI_TNK1
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka2
                                        .InitRowIdx = rowIdUri.URI_TNK2
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka3
                                        .InitRowIdx = rowIdUri.URI_TNK3
                                        .InitColIdx = 0
                                    Case genmTokskTkaSyurui.UriTka4
                                        .InitRowIdx = rowIdUri.URI_TNK4
                                        .InitColIdx = 0
                                End Select
                            End If
                        End With
                End Select

            ElseIf WW_ReadErrNo = 15 Then
                '商品マスタに該当する商品コードなし
                WW_ErrMsg = "商品マスタに存在しない商品コードのため、" & vbCrLf & _
                            "単価計算ダイアログを表示できません。"
                Exit Try
            Else
                ' Any other search result ends without a message from this module: the return
                ' stays -255 and no dialog is created.
                Exit Try
            End If

            '得意先商品別単価での検索結果
            If PI_UriTnkArg.TOKHIN_TANKA_KBN >= genmTokhinTankaKbn.TokHin Then 'かつ得意先商品別単価を優先売上単価として採用する場合
                ' The M54 read comes before the M56 reads so that later nonzero tier prices
                ' overwrite InitRowIdx. This gives the same precedence as GetUriTnk: PI_NounyuCd
                ' tier, then blank-code tier, then M54, then the master price. The M54 row is
                ' shown and selectable even when its price is 0.
                WW_ReadErrNo = Read_M54_TOKSK_HIN_TNK(PI_UriTnkArg.TOKSK_CD, PI_HinCd, PI_TankaFl, WW_MSTTnk, WW_ErrMsg)
                Select Case WW_ReadErrNo
                    Case 0
                        If PI_UriTnkArg.ZeiType = FK08ZeiType.Komi Then
                            With m_FK08Info.Rows(rowIdUri.T_H_TNK)
                                .IsVisible = True
                                With .TrkTnk
                                    .Kin = WW_MSTTnk.TRK_TNK_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .CanSelect = True
                                End With
                            End With
                            ' A nonzero price with no rate makes the M54 row the starting row. A
                            ' nonzero rate instead replaces TKA_KAKE_RATE and sets TokKakeRate,
                            ' leaving the starting row on a master price.
                            If WW_MSTTnk.TRK_TNK_KOMI <> 0 Then
                                If WW_MSTTnk.M54_KAKE_RATE = 0 Then
                                    '得意先商品別単価
                                    m_FK08Info.InitRowIdx = rowIdUri.T_H_TNK
                                    m_FK08Info.InitColIdx = 0
                                Else
                                    '特別掛率設定時優先
                                    m_FK08Info.TKA_KAKE_RATE = WW_MSTTnk.M54_KAKE_RATE
                                    m_FK08Info.TokKakeRate = True
                                End If
                            Else
                                ' With a zero price, a nonzero rate still overrides the dialog's
                                ' rate, matching GetUriTnk, where an M54 rate applies whatever the
                                ' row's price.
                                If WW_MSTTnk.M54_KAKE_RATE <> 0 Then
                                    '得意先掛率
                                    m_FK08Info.TKA_KAKE_RATE = WW_MSTTnk.M54_KAKE_RATE
                                    m_FK08Info.TokKakeRate = True
                                End If
                            End If
                        Else
                            With m_FK08Info.Rows(rowIdUri.T_H_TNK)
                                .IsVisible = True
                                With .TrkTnk
                                    .Kin = WW_MSTTnk.TRK_TNK_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .CanSelect = True
                                End With
                            End With
                            If WW_MSTTnk.TRK_TNK_NUKI <> 0 Then
                                If WW_MSTTnk.M54_KAKE_RATE = 0 Then
                                    '得意先商品別単価
                                    m_FK08Info.InitRowIdx = rowIdUri.T_H_TNK
                                    m_FK08Info.InitColIdx = 0
                                Else
                                    '特別掛率設定時優先
                                    m_FK08Info.TKA_KAKE_RATE = WW_MSTTnk.M54_KAKE_RATE
                                    m_FK08Info.TokKakeRate = True
                                End If
                            Else
                                If WW_MSTTnk.M54_KAKE_RATE <> 0 Then
                                    '得意先掛率
                                    m_FK08Info.TKA_KAKE_RATE = WW_MSTTnk.M54_KAKE_RATE
                                    m_FK08Info.TokKakeRate = True
                                End If
                            End If
                        End If
                    Case 15
                        '該当データが無い場合は何もしない
                    Case Else
                        Exit Try
                End Select
            End If

            '納入先商品別単価を優先売上単価として採用する場合
            If PI_UriTnkArg.TOKHIN_TANKA_KBN >= genmTokhinTankaKbn.TokHinTnk Then

                '数量別単価(納入先無し)での検索結果
                WW_ReadErrNo = Read_M56_T_N_HIN_SUR_TNK(PI_UriTnkArg.TOKSK_CD, Space(14), PI_HinCd, PI_TankaFl, PI_UriSur, PI_CaseSur, WW_MSTTnk, WW_ErrMsg)
                ' The blank-code tier is read first. PI_UriSur is passed unchanged because
                ' Read_M56_T_N_HIN_SUR_TNK picks PI_CaseSur itself for parCase.
                Select Case WW_ReadErrNo
                    Case 0
                        If PI_UriTnkArg.ZeiType = FK08ZeiType.Komi Then
                            With m_FK08Info.Rows(rowIdUri.T_H_SUR_TNK)
                                .IsVisible = True
                                With .TrkTnk
                                    .Kin = WW_MSTTnk.TRK_TNK_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .CanSelect = True
                                End With
                            End With
                            ' Only a nonzero tier price moves the starting row; a zero price is
                            ' still shown as a selectable row.
                            If WW_MSTTnk.TRK_TNK_KOMI <> 0 Then
                                '数量別単価（納入先なし）
                                m_FK08Info.InitRowIdx = rowIdUri.T_H_SUR_TNK
                                m_FK08Info.InitColIdx = 0
                            End If
                        Else
                            With m_FK08Info.Rows(rowIdUri.T_H_SUR_TNK)
                                .IsVisible = True
                                With .TrkTnk
                                    .Kin = WW_MSTTnk.TRK_TNK_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .CanSelect = True
                                End With
                            End With
                            If WW_MSTTnk.TRK_TNK_NUKI <> 0 Then
                                '数量別単価（納入先なし）
                                m_FK08Info.InitRowIdx = rowIdUri.T_H_SUR_TNK
                                m_FK08Info.InitColIdx = 0
                            End If
                        End If
                    Case 15
                        '該当データが無い場合は何もしない
                    Case Else
                        Exit Try
                End Select

                ' The PI_NounyuCd tier is read last, so a nonzero price here takes the starting
                ' row from every row filled earlier.
                If Trim(PI_NounyuCd) <> "" Then
                    '納入先指定
                    WW_ReadErrNo = Read_M56_T_N_HIN_SUR_TNK(PI_UriTnkArg.TOKSK_CD, PI_NounyuCd, PI_HinCd, PI_TankaFl, PI_UriSur, PI_CaseSur, WW_MSTTnk, WW_ErrMsg)
                    Select Case WW_ReadErrNo
                        Case 0
                            If PI_UriTnkArg.ZeiType = FK08ZeiType.Komi Then
                                With m_FK08Info.Rows(rowIdUri.T_N_H_SUR_TNK)
                                    .IsVisible = True
                                    With .TrkTnk
                                        .Kin = WW_MSTTnk.TRK_TNK_KOMI
                                        .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                        .CanSelect = True
                                    End With
                                End With
                                ' A zero price from this row leaves the starting row where the
                                ' earlier steps put it.
                                If WW_MSTTnk.TRK_TNK_KOMI <> 0 Then
                                    '数量別単価（納入先あり）
                                    m_FK08Info.InitRowIdx = rowIdUri.T_N_H_SUR_TNK
                                    m_FK08Info.InitColIdx = 0
                                End If
                            Else
                                With m_FK08Info.Rows(rowIdUri.T_N_H_SUR_TNK)
                                    .IsVisible = True
                                    With .TrkTnk
                                        .Kin = WW_MSTTnk.TRK_TNK_NUKI
                                        .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_UriTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                        .CanSelect = True
                                    End With
                                End With
                                If WW_MSTTnk.TRK_TNK_NUKI <> 0 Then
                                    '数量別単価（納入先あり）
                                    m_FK08Info.InitRowIdx = rowIdUri.T_N_H_SUR_TNK
                                    m_FK08Info.InitColIdx = 0
                                End If
                            End If
                        Case 15
                            '該当データが無い場合は何もしない
                        Case Else
                            Exit Try
                    End Select
                End If
            End If

            '単価計算ダイアログを表示
            WW_FRM_FK08 = New FRM_FK08
            ' If the newly created form already reports Abort, the method ends with -255 without
            ' showing it; the Finally block then disposes it.
            If WW_FRM_FK08.DialogResult = DialogResult.Abort Then
                Exit Try
            End If

            ' Modal: execution resumes only after the dialog closes, so m_FK08Info holds the
            ' outcome on the following lines.
            WW_FRM_FK08.ShowDialog(PI_OwnerForm)

            ' The reference is cleared after disposing so the Finally block does not dispose the
            ' form a second time.
            WW_FRM_FK08.Dispose()
            WW_FRM_FK08 = Nothing

            ' IsSelected was cleared by InitializeForUri, so 100 is returned whenever the dialog
            ' leaves it False, and PO_UriTnk stays 0.
            If m_FK08Info.IsSelected Then
                ShowUriTnkBox = 0
                PO_UriTnk = m_FK08Info.SelectedTnk
            Else
                ShowUriTnkBox = 100
            End If

        Catch ex As Exception

            Dim stTrace As New StackTrace()
            Dim stFrame As StackFrame = stTrace.GetFrame(0)
            WW_ErrMsg = ex.Message & vbCrLf & vbCrLf & stFrame.GetMethod.ReflectedType.ToString & vbCrLf & stFrame.GetMethod.Name
        Finally
            ' Covers the paths that skip the normal Dispose, such as the Abort exit or an
            ' exception during ShowDialog. Errors from Dispose are swallowed so the message box
            ' below still runs.
            If WW_FRM_FK08 IsNot Nothing Then
                Try
                    WW_FRM_FK08.Dispose()
                    WW_FRM_FK08 = Nothing
                Catch
                    '例外は無視
                End Try
            End If
            If WW_ErrMsg <> "" Then MessageBox.Show(WW_ErrMsg, C_MODULE_NAME, Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Function

    ''' <summary>
    ''' 商品別、得意先商品別取得用
    ''' </summary>
    ''' <returns>0 - 正常</returns>
    Private Function Read_M54_TOKSK_HIN_TNK(ByVal PI_TokskCd As String, _
                                            ByVal PI_HinCd As String, _
                                            ByVal PI_TankaFl As genmTankaFl, _
                                            ByRef PO_Struct As typMstTnk, _
                                            ByRef PO_ErrMsg As String) As Integer

        ' Fetches KAKE_RATE and the URI_TNK pair for one TOKSK_CD, item and price flag. Returns 0
        ' with PO_Struct filled, 15 when ExecuteAdapter reports Com01Err.Inv, and -255 otherwise.
        ' PO_ErrMsg is cleared at the start and filled only for failures, not for 15.
        Read_M54_TOKSK_HIN_TNK = -255

        Dim WW_Error As Com01Def.Com01Err
        Dim WW_SQLText As String
        Dim WW_MySet As DataSet = Nothing

        Try

            PO_ErrMsg = ""
            PO_Struct.Initialize()

            WW_SQLText = ""

            WW_SQLText &= "SELECT "
            WW_SQLText &= " THT.KAKE_RATE AS M54_KAKE_RATE, "
            WW_SQLText &= " THT.URI_TNK_NUKI, THT.URI_TNK_KOMI "
            WW_SQLText &= "FROM"
            WW_SQLText &= " M54_TOKSK_HIN_TNK AS THT "
            WW_SQLText &= "WHERE "
            ' Single quotes in the codes are doubled before being embedded, so a code A'B is sent
            ' as 'A''B' and compared as written.
            WW_SQLText &= " THT.TOKSK_CD = '" & Replace(PI_TokskCd, "'", "''") & "' AND "
            WW_SQLText &= " THT.HIN_CD = '" & Replace(PI_HinCd, "'", "''") & "' AND "
            ' CStr of an enum yields its numeric value, so the column is compared with the flag's
            ' integer, not its name.
            WW_SQLText &= " THT.TANKA_FL = " & CStr(PI_TankaFl) & " AND "
            WW_SQLText &= " THT.KAISYA_CD = '" & gstrKaiCd & "' "

            WW_MySet = New DataSet
            WW_Error = gcnnMain.ExecuteAdapter(WW_SQLText, WW_MySet, "")

            If WW_Error <> Com01Def.Com01Err.Ok Then
                ' Com01Err.Inv becomes 15 with no message, which callers treat as no row. Any
                ' other non-Ok result keeps -255 and sets a message that the caller's Finally
                ' block shows.
                If WW_Error = Com01Def.Com01Err.Inv Then
                    Read_M54_TOKSK_HIN_TNK = 15
                Else
                    PO_ErrMsg = "得意先別商品単価マスタの読み込みに失敗しました。"
                End If
                Exit Try
            End If

            ' Only the first row is read. CInt and CDec cannot convert a database NULL, so a NULL
            ' in any of the three columns raises an exception and the function returns -255 with
            ' the exception text.
            PO_Struct.M54_KAKE_RATE = CInt(WW_MySet.Tables(0).Rows(0).Item("M54_KAKE_RATE"))
            PO_Struct.TRK_TNK_NUKI = CDec(WW_MySet.Tables(0).Rows(0).Item("URI_TNK_NUKI"))
            PO_Struct.TRK_TNK_KOMI = CDec(WW_MySet.Tables(0).Rows(0).Item("URI_TNK_KOMI"))

            Read_M54_TOKSK_HIN_TNK = 0

        Catch ex As Exception

            Dim stTrace As New StackTrace()
            Dim stFrame As StackFrame = stTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stFrame.GetMethod.ReflectedType.ToString & vbCrLf & stFrame.GetMethod.Name

        Finally
            ' The DataSet is disposed on every path, including Exit Try and exceptions. A failure
            ' while disposing is ignored so it cannot replace the function's result.
            Try
                If WW_MySet IsNot Nothing Then
                    WW_MySet.Dispose()
                    WW_MySet = Nothing
                End If
            Catch
                '例外は無視
            End Try
        End Try

    End Function

    ''' <summary>
    ''' 得意先別納入先登録済み商品単価取得
    ''' </summary>
    ''' <returns>0 - 正常</returns>
    Private Function Read_M56_T_N_HIN_SUR_TNK(ByVal PI_TokskCd As String, _
                                              ByVal PI_NounyuCd As String, _
                                              ByVal PI_HinCd As String, _
                                              ByVal PI_TankaFl As genmTankaFl, _
                                              ByVal PI_UriSur As Decimal, _
                                              ByVal PI_CaseSur As Decimal, _
                                              ByRef PO_Struct As typMstTnk, _
                                              ByRef PO_ErrMsg As String) As Integer

        ' Fetches the URI_TNK pair from the tier table for one TOKSK_CD, NOUNYU_CD and item,
        ' choosing the tier by quantity. Return codes and PO_ErrMsg handling match
        ' Read_M54_TOKSK_HIN_TNK. M54_KAKE_RATE is always 0 on return.
        Read_M56_T_N_HIN_SUR_TNK = -255

        Dim WW_Error As Com01Def.Com01Err
        Dim WW_SQLText As String
        Dim WW_MySet As DataSet = Nothing

        Try

            PO_ErrMsg = ""
            PO_Struct.Initialize()

            WW_SQLText = ""

            ' TOP 1 with ORDER BY TO_SUR picks the smallest upper bound that still covers the
            ' quantity. With tiers of TO_SUR 10, 50 and 100 and a quantity of 30, the 50 and 100
            ' rows qualify and the 50 row is returned; above 100 no row qualifies.
            WW_SQLText &= "SELECT TOP 1 "
            WW_SQLText &= " TNHT.URI_TNK_NUKI, TNHT.URI_TNK_KOMI "
            WW_SQLText &= "FROM "
            WW_SQLText &= " M56_T_N_HIN_SUR_TNK AS TNHT "
            WW_SQLText &= "WHERE "
            WW_SQLText &= " TNHT.TOKSK_CD = '" & Replace(PI_TokskCd, "'", "''") & "' AND "
            ' Callers pass either PI_NounyuCd or 14 spaces, so the blank-code rows are matched by
            ' that exact padded value.
            WW_SQLText &= " TNHT.NOUNYU_CD = '" & Replace(PI_NounyuCd, "'", "''") & "' AND "
            WW_SQLText &= " TNHT.HIN_CD = '" & Replace(PI_HinCd, "'", "''") & "' AND "
            WW_SQLText &= " TNHT.TANKA_FL = " & CStr(PI_TankaFl) & " AND "
            ' Math.Abs makes a negative quantity match the same tier as its positive counterpart,
            ' so -30 and 30 select the same row. parCase compares the case quantity; every other
            ' flag compares the plain quantity.
            If PI_TankaFl = genmTankaFl.parCase Then
                WW_SQLText &= " TNHT.TO_SUR >= " & Math.Abs(PI_CaseSur) & " AND "
            Else
                WW_SQLText &= " TNHT.TO_SUR >= " & Math.Abs(PI_UriSur) & " AND "
            End If
            WW_SQLText &= " TNHT.KAISYA_CD = '" & gstrKaiCd & "' "
            WW_SQLText &= "ORDER BY "
            WW_SQLText &= " TNHT.TO_SUR "

            WW_MySet = New DataSet
            WW_Error = gcnnMain.ExecuteAdapter(WW_SQLText, WW_MySet, "")

            If WW_Error <> Com01Def.Com01Err.Ok Then
                If WW_Error = Com01Def.Com01Err.Inv Then
                    Read_M56_T_N_HIN_SUR_TNK = 15
                Else
                    PO_ErrMsg = "得意先納入先商品数量別単価マスタの読み込みに失敗しました。"
                End If
                Exit Try
            End If

            ' Both prices come from the same row, so switching ZeiType changes the column but
            ' never the tier.
            PO_Struct.TRK_TNK_NUKI = CDec(WW_MySet.Tables(0).Rows(0).Item("URI_TNK_NUKI"))
            PO_Struct.TRK_TNK_KOMI = CDec(WW_MySet.Tables(0).Rows(0).Item("URI_TNK_KOMI"))

            Read_M56_T_N_HIN_SUR_TNK = 0

        Catch ex As Exception

            Dim stTrace As New StackTrace()
            Dim stFrame As StackFrame = stTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stFrame.GetMethod.ReflectedType.ToString & vbCrLf & stFrame.GetMethod.Name

        Finally
            Try
                If WW_MySet IsNot Nothing Then
                    WW_MySet.Dispose()
                    WW_MySet = Nothing
                End If
            Catch
                '例外は無視
            End Try
        End Try

    End Function

    ''' <summary>
    ''' 仕入単価計算
    ''' </summary>
    Public Function GetSirTnk(ByVal PI_SirTnkArg As gtypFK08SirTnkArg, _
                              ByVal PI_HinCd As String, _
                              ByVal PI_TankaFl As genmTankaFl, _
                              ByRef PO_SirTnk As Decimal, _
                              Optional ByVal PI_KakerituYouhi As genmKakerituYouhi = genmKakerituYouhi.NotNeed) As Integer

        Dim WW_HinErrNo As Integer

        ' Same -255 default as GetUriTnk. The chain has two steps: an M55 row with a nonzero price
        ' in the chosen column, then an item-master price chosen by TKA_SYURUI and scaled by
        ' WW_KakeRate.
        GetSirTnk = -255

        Dim WW_ErrMsg As String = ""

        Dim WW_ReadErrNo As Integer
        Dim WW_MSTTnk As typMstTnk = New typMstTnk
        Dim WW_KakeRate As Integer = 100
        Dim WW_KakePermit As Boolean = True
        Dim WW_Flag As Boolean = False
        Dim WW_HinSearched As Boolean = False
        Dim WW_SirTnk As Decimal = 0

        Try

            PO_SirTnk = 0

            ' Only parCase keeps its own prices. Every other flag, parJur included, is treated as
            ' parSur, so the M55 query and the master lookup never use weight prices. PI_TankaFl
            ' is ByVal, so the caller's value is unchanged.
            If PI_TankaFl <> genmTankaFl.parCase Then
                PI_TankaFl = genmTankaFl.parSur
            End If

            '掛率適用有無を取得
            If IsNothing(PI_KakerituYouhi) Then
                WW_HinErrNo = FK02.FK02_Search_Hin(PI_HinCd, False, FK02.FK02Siyokbn.SiyoAll, "", "", "", 0, 0, 0, "", 0, 0, 0, 0)
                If WW_HinErrNo = 0 Then
                    If FK02.gusrFK02_Hin.KAKERITU_YOUHI = genmKakerituYouhi.NotNeed Then
                        WW_KakePermit = False
                    End If
                End If
                WW_HinSearched = True
            Else
                ' The optional argument defaults to NotNeed here, unlike GetUriTnk, so unless a
                ' caller passes another value the rate stays 100 and master prices are used as
                ' stored.
                If PI_KakerituYouhi = genmKakerituYouhi.NotNeed Then
                    WW_KakePermit = False
                End If
            End If

            If WW_KakePermit Then
                WW_KakeRate = PI_SirTnkArg.TKA_KAKE_RATE
            End If

            ' M55 is read only when SIRHIN_TANKA_KBN is at least SirHin. A zero price in the
            ' chosen column counts as no price, and unlike M54 this table supplies no rate.
            If PI_SirTnkArg.SIRHIN_TANKA_KBN >= genmSirhinTankaKbn.SirHin Then
                If WW_Flag = False Then
                    WW_ReadErrNo = Read_M55_SIRSK_HIN_TNK(PI_SirTnkArg.SIRSK_CD, PI_HinCd, PI_TankaFl, WW_MSTTnk, WW_ErrMsg)
                    Select Case WW_ReadErrNo
                        Case 0
                            If PI_SirTnkArg.ZeiType = FK08ZeiType.Komi Then
                                If WW_MSTTnk.TRK_TNK_KOMI <> 0 Then
                                    '採用
                                    WW_SirTnk = WW_MSTTnk.TRK_TNK_KOMI
                                    WW_Flag = True
                                End If
                            Else
                                If WW_MSTTnk.TRK_TNK_NUKI <> 0 Then
                                    '採用
                                    WW_SirTnk = WW_MSTTnk.TRK_TNK_NUKI
                                    WW_Flag = True
                                End If
                            End If
                        Case 15
                            '該当データなし:何もしない
                        Case Else
                            Exit Try
                    End Select
                End If
            End If

            '標準仕入単価を採用
            If WW_Flag = False Then

                ' Searches the item master only if the rate check did not already do so.
                If WW_HinSearched = False Then
                    WW_HinErrNo = FK02.FK02_Search_Hin(PI_HinCd, False, FK02.FK02Siyokbn.SiyoAll, "", "", "", 0, 0, 0, "", 0, 0, 0, 0)
                End If

                Select Case WW_HinErrNo
                    Case 0
                        Select Case PI_TankaFl
                            ' A TKA_SYURUI outside the three listed values leaves the price at 0
                            ' but still counts as found.
                            Case genmTankaFl.parCase
                                If PI_SirTnkArg.ZeiType = FK08ZeiType.Komi Then
                                    Select Case PI_SirTnkArg.TKA_SYURUI
                                        Case genmSirskTkaSyurui.HyojunUri
                                            WW_SirTnk = FK02.gusrFK02_Hin.HURI_CASE_TNK_KOMI * WW_KakeRate / 100
                                        Case genmSirskTkaSyurui.HyojunSir
                                            WW_SirTnk = FK02.gusrFK02_Hin.HSIR_CASE_TNK_KOMI * WW_KakeRate / 100
                                        Case genmSirskTkaSyurui.HyojunGenka
                                            ' With Komi, HyojunGenka always gives 0, in both the
                                            ' case and plain branches. The NUKI branches read
                                            ' HGEN_CASE_TNK_NUKI or HGEN_TNK_NUKI.
                                            WW_SirTnk = 0
                                    End Select
                                Else
                                    Select Case PI_SirTnkArg.TKA_SYURUI
                                        Case genmSirskTkaSyurui.HyojunUri
                                            WW_SirTnk = FK02.gusrFK02_Hin.HURI_CASE_TNK_NUKI * WW_KakeRate / 100
                                        Case genmSirskTkaSyurui.HyojunSir
                                            WW_SirTnk = FK02.gusrFK02_Hin.HSIR_CASE_TNK_NUKI * WW_KakeRate / 100
                                        Case genmSirskTkaSyurui.HyojunGenka
                                            WW_SirTnk = FK02.gusrFK02_Hin.HGEN_CASE_TNK_NUKI * WW_KakeRate / 100
                                    End Select
                                End If
                            Case Else
                                If PI_SirTnkArg.ZeiType = FK08ZeiType.Komi Then
                                    Select Case PI_SirTnkArg.TKA_SYURUI
                                        Case genmSirskTkaSyurui.HyojunUri
                                            WW_SirTnk = FK02.gusrFK02_Hin.HURI_TNK_KOMI * WW_KakeRate / 100
                                        Case genmSirskTkaSyurui.HyojunSir
                                            WW_SirTnk = FK02.gusrFK02_Hin.HSIR_TNK_KOMI * WW_KakeRate / 100
                                        Case genmSirskTkaSyurui.HyojunGenka
                                            WW_SirTnk = 0
                                    End Select
                                Else
                                    Select Case PI_SirTnkArg.TKA_SYURUI
                                        Case genmSirskTkaSyurui.HyojunUri
                                            WW_SirTnk = FK02.gusrFK02_Hin.HURI_TNK_NUKI * WW_KakeRate / 100
                                        Case genmSirskTkaSyurui.HyojunSir
                                            WW_SirTnk = FK02.gusrFK02_Hin.HSIR_TNK_NUKI * WW_KakeRate / 100
                                        Case genmSirskTkaSyurui.HyojunGenka
                                            WW_SirTnk = FK02.gusrFK02_Hin.HGEN_TNK_NUKI * WW_KakeRate / 100
                                    End Select
                                End If
                        End Select
                        WW_Flag = True
                    ' An item missing from the master yields price 0 and return 0, as in
                    ' GetUriTnk.
                    Case 15
                        WW_SirTnk = 0
                        WW_Flag = True
                    Case Else
                        Exit Try
                End Select
            End If

            ' Rounded exactly as in GetUriTnk, whether the price came from M55 or from the scaled
            ' master field.
            WW_SirTnk = COM07_RoundDecimal(WW_SirTnk, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)

            PO_SirTnk = WW_SirTnk
            GetSirTnk = 0

        Catch ex As Exception

            Dim stTrace As New StackTrace()
            Dim stFrame As StackFrame = stTrace.GetFrame(0)
            WW_ErrMsg = ex.Message & vbCrLf & vbCrLf & stFrame.GetMethod.ReflectedType.ToString & vbCrLf & stFrame.GetMethod.Name

        Finally
            If WW_ErrMsg <> "" Then MessageBox.Show(WW_ErrMsg, C_MODULE_NAME, Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Function

    ''' <summary>
    ''' 入数(入荷単位)を仕入単価として返す
    ''' </summary>
    Public Function GetTnJyu(ByVal PI_HinCd As String, _
                             ByRef PO_SirTnk As Decimal) As Integer

        ' Returns the item master's TANI_JUR through PO_SirTnk with no rounding and no rate. An
        ' item not in the master gives 0 and return 0. Any other search failure returns -255 with
        ' no message from this module.
        GetTnJyu = -255

        Dim WW_ErrMsg As String = ""

        Dim WW_ReadErrNo As Integer
        Dim WW_SirTnk As Decimal = 0

        Try

            PO_SirTnk = 0

            WW_ReadErrNo = FK02.FK02_Search_Hin(PI_HinCd, False, FK02.FK02Siyokbn.SiyoAll, "", "", "", 0, 0, 0, "", 0, 0, 0, 0)

            Select Case WW_ReadErrNo
                Case 0
                    WW_SirTnk = FK02.gusrFK02_Hin.TANI_JUR
                Case 15
                    WW_SirTnk = 0
                Case Else
                    Exit Try
            End Select

            PO_SirTnk = WW_SirTnk
            GetTnJyu = 0

        Catch ex As Exception

            Dim stTrace As New StackTrace()
            Dim stFrame As StackFrame = stTrace.GetFrame(0)
            WW_ErrMsg = ex.Message & vbCrLf & vbCrLf & stFrame.GetMethod.ReflectedType.ToString & vbCrLf & stFrame.GetMethod.Name

        Finally
            If WW_ErrMsg <> "" Then MessageBox.Show(WW_ErrMsg, C_MODULE_NAME, Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Function

    ''' <summary>
    ''' 単価計算ダイアログ表示
    ''' </summary>
    ''' <remarks>
    ''' 更新履歴：2018/4/17 
    ''' </remarks>
    Public Function ShowSirTnkBox(ByRef PI_OwnerForm As Form, _
                                  ByVal PI_SirTnkArg As gtypFK08SirTnkArg, _
                                  ByVal PI_HinCd As String, _
                                  ByVal PI_TankaFl As genmTankaFl, _
                                  ByRef PO_SirTnk As Decimal) As Integer

        ' Return codes match ShowUriTnkBox: 0 with PO_SirTnk set on a selection, 100 without one,
        ' -255 on failure. Candidates come from the item master's three standard fields and, when
        ' enabled, one M55 row.
        ShowSirTnkBox = -255

        Dim WW_ErrMsg As String = ""
        Dim WW_ReadErrNo As Integer
        Dim WW_MSTTnk As FK08.typMstTnk = New FK08.typMstTnk
        Dim WW_KakePermit As Boolean = True

        Dim WW_FRM_FK08 As FRM_FK08 = Nothing

        Try

            PO_SirTnk = 0

            '戻り値クリア
            m_FK08Info.InitializeForSir(PI_TankaFl)

            ' Copied after InitializeForSir, which would otherwise reset them to Nuki, 100 and
            ' Down.
            m_FK08Info.ZeiType = PI_SirTnkArg.ZeiType
            m_FK08Info.TKA_KAKE_RATE = PI_SirTnkArg.TKA_KAKE_RATE
            m_FK08Info.KNG_HSU_FL = PI_SirTnkArg.KNG_HSU_FL

            ' The flag is narrowed after InitializeForSir, which tests only for parCase, so the
            ' titles come out the same either way. From here on, parJur reads plain prices and the
            ' M55 query uses parSur.
            If PI_TankaFl <> genmTankaFl.parCase Then
                PI_TankaFl = genmTankaFl.parSur
            End If

            ' As in ShowUriTnkBox, a missing item ends with a message and -255, and the item's
            ' KAKERITU_YOUHI alone decides IsUseKakeRate.
            WW_ReadErrNo = FK02.FK02_Search_Hin(PI_HinCd, False, FK02.FK02Siyokbn.SiyoAll, "", "", "", 0, 0, 0, "", 0, 0, 0, 0)
            If WW_ReadErrNo = 0 Then
                '掛率適用有無を取得
                If FK02.gusrFK02_Hin.KAKERITU_YOUHI = genmKakerituYouhi.NotNeed Then
                    WW_KakePermit = False
                End If

                Select Case PI_TankaFl
                    Case genmTankaFl.parCase
                        With m_FK08Info
                            '標準売上
                            If PI_SirTnkArg.ZeiType = FK08ZeiType.Komi Then
                                With .Rows(rowIdSir.HURI_TNK).TrkTnk                             '標準売上単価(WI_HTka)
                                    .Kin = FK02.gusrFK02_Hin.HURI_CASE_TNK_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdSir.HSIR_TNK).TrkTnk
                                    .Kin = FK02.gusrFK02_Hin.HSIR_CASE_TNK_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                ' With Komi, this row is given no master price, so it keeps the 0
                                ' from InitializeForSir; the plain-flag branch below sets 0
                                ' explicitly. Both match GetSirTnk, which returns 0 for
                                ' HyojunGenka with Komi.
                                With .Rows(rowIdSir.HGEN_TNK).TrkTnk
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                ' TKA_SYURUI picks the starting row. An unmatched value leaves
                                ' index 0, which is HURI_TNK in this layout.
                                Select Case PI_SirTnkArg.TKA_SYURUI
                                    Case genmSirskTkaSyurui.HyojunUri
                                        .InitRowIdx = rowIdSir.HURI_TNK
                                        .InitColIdx = 0
                                    Case genmSirskTkaSyurui.HyojunSir
                                        .InitRowIdx = rowIdSir.HSIR_TNK
                                        .InitColIdx = 0
                                    Case genmSirskTkaSyurui.HyojunGenka
                                        .InitRowIdx = rowIdSir.HGEN_TNK
                                        .InitColIdx = 0
                                End Select
                            Else
                                With .Rows(rowIdSir.HURI_TNK).TrkTnk                             '標準売上単価(WI_HTka)
                                    .Kin = FK02.gusrFK02_Hin.HURI_CASE_TNK_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdSir.HSIR_TNK).TrkTnk
                                    .Kin = FK02.gusrFK02_Hin.HSIR_CASE_TNK_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdSir.HGEN_TNK).TrkTnk
                                    .Kin = FK02.gusrFK02_Hin.HGEN_CASE_TNK_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                Select Case PI_SirTnkArg.TKA_SYURUI
                                    Case genmSirskTkaSyurui.HyojunUri
                                        .InitRowIdx = rowIdSir.HURI_TNK
                                        .InitColIdx = 0
                                    Case genmSirskTkaSyurui.HyojunSir
                                        .InitRowIdx = rowIdSir.HSIR_TNK
                                        .InitColIdx = 0
                                    Case genmSirskTkaSyurui.HyojunGenka
                                        .InitRowIdx = rowIdSir.HGEN_TNK
                                        .InitColIdx = 0
                                End Select
                            End If
                        End With
                    Case Else
                        With m_FK08Info
                            '標準売上
                            If PI_SirTnkArg.ZeiType = FK08ZeiType.Komi Then
                                With .Rows(rowIdSir.HURI_TNK).TrkTnk                             '標準売上単価(WI_HTka)
                                    .Kin = FK02.gusrFK02_Hin.HURI_TNK_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdSir.HSIR_TNK).TrkTnk
                                    .Kin = FK02.gusrFK02_Hin.HSIR_TNK_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdSir.HGEN_TNK).TrkTnk
                                    .Kin = 0
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                Select Case PI_SirTnkArg.TKA_SYURUI
                                    Case genmSirskTkaSyurui.HyojunUri
                                        .InitRowIdx = rowIdSir.HURI_TNK
                                        .InitColIdx = 0
                                    Case genmSirskTkaSyurui.HyojunSir
                                        .InitRowIdx = rowIdSir.HSIR_TNK
                                        .InitColIdx = 0
                                    Case genmSirskTkaSyurui.HyojunGenka
                                        .InitRowIdx = rowIdSir.HGEN_TNK
                                        .InitColIdx = 0
                                End Select
                            Else
                                With .Rows(rowIdSir.HURI_TNK).TrkTnk                             '標準売上単価(WI_HTka)
                                    .Kin = FK02.gusrFK02_Hin.HURI_TNK_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdSir.HSIR_TNK).TrkTnk
                                    .Kin = FK02.gusrFK02_Hin.HSIR_TNK_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                With .Rows(rowIdSir.HGEN_TNK).TrkTnk
                                    .Kin = FK02.gusrFK02_Hin.HGEN_TNK_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .IsUseKakeRate = WW_KakePermit
                                    .CanSelect = True
                                End With
                                Select Case PI_SirTnkArg.TKA_SYURUI
                                    Case genmSirskTkaSyurui.HyojunUri
                                        .InitRowIdx = rowIdSir.HURI_TNK
                                        .InitColIdx = 0
                                    Case genmSirskTkaSyurui.HyojunSir
                                        .InitRowIdx = rowIdSir.HSIR_TNK
                                        .InitColIdx = 0
                                    Case genmSirskTkaSyurui.HyojunGenka
                                        .InitRowIdx = rowIdSir.HGEN_TNK
                                        .InitColIdx = 0
                                End Select
                            End If
                        End With
                End Select
            ElseIf WW_ReadErrNo = 15 Then
                '商品マスタに該当する商品コードなし
                WW_ErrMsg = "商品マスタに存在しない商品コードのため、" & vbCrLf & _
                            "単価計算ダイアログを表示できません。"
                Exit Try
            Else
                Exit Try
            End If

            ' The M55 row is shown and selectable whenever it exists, even with a zero price; only
            ' a nonzero price moves the starting row to it.
            If PI_SirTnkArg.SIRHIN_TANKA_KBN >= genmSirhinTankaKbn.SirHin Then
                WW_ReadErrNo = Read_M55_SIRSK_HIN_TNK(PI_SirTnkArg.SIRSK_CD, PI_HinCd, PI_TankaFl, WW_MSTTnk, WW_ErrMsg)
                Select Case WW_ReadErrNo
                    Case 0
                        If PI_SirTnkArg.ZeiType = FK08ZeiType.Komi Then
                            With m_FK08Info.Rows(rowIdSir.S_H_TNK)
                                .IsVisible = True
                                With .TrkTnk
                                    .Kin = WW_MSTTnk.TRK_TNK_KOMI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .CanSelect = True
                                End With
                            End With
                            If WW_MSTTnk.TRK_TNK_KOMI <> 0 Then
                                '仕入先商品別単価
                                m_FK08Info.InitRowIdx = rowIdSir.S_H_TNK
                                m_FK08Info.InitColIdx = 0
                            End If
                        Else
                            With m_FK08Info.Rows(rowIdSir.S_H_TNK)
                                .IsVisible = True
                                With .TrkTnk
                                    .Kin = WW_MSTTnk.TRK_TNK_NUKI
                                    .Kin = COM07_RoundDecimal(.Kin, gKetaTANKA_SYOSU_DISP, CType(PI_SirTnkArg.KNG_HSU_FL, Com07_RoundKbn), False)
                                    .CanSelect = True
                                End With
                            End With
                            If WW_MSTTnk.TRK_TNK_NUKI <> 0 Then
                                '仕入先商品別単価
                                m_FK08Info.InitRowIdx = rowIdSir.S_H_TNK
                                m_FK08Info.InitColIdx = 0
                            End If
                        End If
                    Case 15
                        '該当データなし:何もしない
                    Case Else
                        Exit Try
                End Select
            End If

            ' Same dialog sequence as ShowUriTnkBox: an Abort result at creation skips the dialog;
            ' otherwise ShowDialog blocks until the dialog closes, then the form is disposed and
            ' the reference cleared.
            WW_FRM_FK08 = New FRM_FK08
            If WW_FRM_FK08.DialogResult = DialogResult.Abort Then
                Exit Try
            End If
            WW_FRM_FK08.ShowDialog(PI_OwnerForm)

            WW_FRM_FK08.Dispose()
            WW_FRM_FK08 = Nothing

            ' IsSelected and SelectedTnk were reset by InitializeForSir, so closing without a
            ' selection returns 100 with PO_SirTnk left at 0.
            If m_FK08Info.IsSelected Then
                ShowSirTnkBox = 0
                PO_SirTnk = m_FK08Info.SelectedTnk
            Else
                ShowSirTnkBox = 100
            End If

        Catch ex As Exception

            Dim stTrace As New StackTrace()
            Dim stFrame As StackFrame = stTrace.GetFrame(0)
            WW_ErrMsg = ex.Message & vbCrLf & vbCrLf & stFrame.GetMethod.ReflectedType.ToString & vbCrLf & stFrame.GetMethod.Name
        Finally
            If WW_FRM_FK08 IsNot Nothing Then
                Try
                    WW_FRM_FK08.Dispose()
                    WW_FRM_FK08 = Nothing
                Catch
                    '例外は無視
                End Try
            End If
            If WW_ErrMsg <> "" Then MessageBox.Show(WW_ErrMsg, C_MODULE_NAME, Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Function

    ''' <summary>
    ''' Fetches the SIR_TNK pair for one SIRSK_CD, item and price flag, mirroring
    ''' Read_M54_TOKSK_HIN_TNK but without a rate column, so M54_KAKE_RATE stays 0. Returns 0 for a
    ''' row, 15 when ExecuteAdapter reports Com01Err.Inv and -255 otherwise; PO_ErrMsg is filled
    ''' only in the last case. Quotes in both codes are doubled, and the flag is embedded as its
    ''' numeric value.
    ''' </summary>
    Private Function Read_M55_SIRSK_HIN_TNK(ByVal PI_SirskCd As String, _
                                            ByVal PI_HinCd As String, _
                                            ByVal PI_TankaFl As genmTankaFl, _
                                            ByRef PO_Struct As typMstTnk, _
                                            ByRef PO_ErrMsg As String) As Integer

        Read_M55_SIRSK_HIN_TNK = -255

        Dim WW_Error As Com01Def.Com01Err
        Dim WW_SQLText As String
        Dim WW_MySet As DataSet = Nothing

        Try

            PO_ErrMsg = ""
            PO_Struct.Initialize()

            WW_SQLText = ""

            WW_SQLText &= "SELECT "
            WW_SQLText &= " SHT.SIR_TNK_NUKI, SHT.SIR_TNK_KOMI "
            WW_SQLText &= "FROM"
            WW_SQLText &= " M55_SIRSK_HIN_TNK AS SHT "
            WW_SQLText &= "WHERE "
            WW_SQLText &= " SHT.SIRSK_CD = '" & Replace(PI_SirskCd, "'", "''") & "' AND "
            WW_SQLText &= " SHT.HIN_CD = '" & Replace(PI_HinCd, "'", "''") & "' AND "
            WW_SQLText &= " SHT.TANKA_FL = " & CStr(PI_TankaFl) & " AND "
            WW_SQLText &= " SHT.KAISYA_CD = '" & gstrKaiCd & "' "

            WW_MySet = New DataSet
            WW_Error = gcnnMain.ExecuteAdapter(WW_SQLText, WW_MySet, "")

            If WW_Error <> Com01Def.Com01Err.Ok Then
                If WW_Error = Com01Def.Com01Err.Inv Then
                    Read_M55_SIRSK_HIN_TNK = 15
                Else
                    PO_ErrMsg = "仕入先別商品単価マスタの読み込みに失敗しました。"
                End If
                Exit Try
            End If

            ' SIR_TNK values go into the shared TRK_TNK fields, so callers handle an M55 row
            ' exactly like an M54 or M56 row.
            PO_Struct.TRK_TNK_NUKI = CDec(WW_MySet.Tables(0).Rows(0).Item("SIR_TNK_NUKI"))
            PO_Struct.TRK_TNK_KOMI = CDec(WW_MySet.Tables(0).Rows(0).Item("SIR_TNK_KOMI"))

            Read_M55_SIRSK_HIN_TNK = 0

        Catch ex As Exception

            Dim stTrace As New StackTrace()
            Dim stFrame As StackFrame = stTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stFrame.GetMethod.ReflectedType.ToString & vbCrLf & stFrame.GetMethod.Name

        Finally
            Try
                If WW_MySet IsNot Nothing Then
                    WW_MySet.Dispose()
                    WW_MySet = Nothing
                End If
            Catch
                '例外は無視
            End Try
        End Try

    End Function

End Module
