Imports FarPoint.Win.Spread

''' <summary>
''' ロット別在庫一覧: lists the lots that FK13Lot.ShowSansyo put in FK13Lot.m_SansyoInfo and, when
''' the caller allows a pick, hands the chosen lot back through m_SansyoInfo.SelLot/IsSelected.
''' The caller sets the title.
''' </summary>
Partial Public Class FRM_FK13_LOT

    ''' <summary>
    ''' Caption of the error box that the constructor shows when the grid setup fails.
    ''' </summary>
    Private Const C_GAMEN_NAME As String = "ロット別在庫一覧"

    '列
    Private Enum enmCol
        ''' <summary>
        ''' Each member's value is its column index, and the constructor sets ColumnCount from the
        ''' number of members. A new member therefore adds a column, which needs a SetHeader call
        ''' and a fill in Load.
        ''' </summary>
        LOT_NO
        LOT_RENBAN
        SELL_BY_YMD
        KIKAKU
        BIKOU
        LOT_IN_YMD
        LOT_GENTANKA
        SirSur
        SirJur
        JituSur
        JituJur
        YukoSur
        YukoJur
    End Enum

    Public Sub New()

        Call InitializeComponent()
        ' SelectData is handed over as the routine that picks a row, so it is the single place
        ' where a lot is returned to the caller.
        SetSelectKeys(Me, spd1, btnSelect, btnCancel, AddressOf SelectData)

        Dim sErrMsg As String = ""
        Try
            With spd1_Main
                .OperationMode = OperationMode.RowMode
                .ColumnCount = [Enum].GetValues(GetType(enmCol)).Length
                .RowCount = 0
                SetHeader(enmCol.LOT_NO, "ロットNo", 110)
                SetHeader(enmCol.LOT_RENBAN, "ロット連番", 70)
                SetHeader(enmCol.SELL_BY_YMD, "賞味期限", 80)
                SetHeader(enmCol.KIKAKU, gstrKIKAKU_TITLE, 90)
                SetHeader(enmCol.BIKOU, "備考", 120)
                SetHeader(enmCol.LOT_IN_YMD, "入庫日", 80)
                SetHeader(enmCol.LOT_GENTANKA, "原価単価", 80)
                SetHeader(enmCol.SirSur, "仕入数", 70)
                SetHeader(enmCol.SirJur, "仕入重量", 70)
                SetHeader(enmCol.JituSur, "実在数", 70)
                SetHeader(enmCol.JituJur, "実在重量", 70)
                SetHeader(enmCol.YukoSur, "有効数", 70)
                SetHeader(enmCol.YukoJur, "有効重量", 70)
            End With
        Catch ex As Exception
            ' Frame 0 is this constructor, so the message ends with the class and method where the
            ' grid setup failed.
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            sErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            ' A setup error is not rethrown. The message is shown and DialogResult becomes Abort,
            ' which the caller has to look at.
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End Try

    End Sub

    Private Sub SetHeader(ByVal PI_Col As enmCol, ByVal PI_Text As String, ByVal PI_Width As Integer)
        ' An empty caption, as when gstrKIKAKU_TITLE is empty, falls back to 規格, so the column
        ' never has a blank header.
        spd1_Main.ColumnHeader.Cells(0, PI_Col).Text = If(PI_Text = "", "規格", PI_Text)
        spd1_Main.Columns(PI_Col).Width = PI_Width
    End Sub

    Private Sub FRM_FK13_LOT_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        With FK13Lot.m_SansyoInfo
            lblHin.Text = .HIN_CD & "  " & .HIN_NM1 & " " & .HIN_NM2
            lblSouko.Text = .SOUKO_CD & "  " & .SOUKO_RM

            ' Row ii shows LotLst(ii) in the same order. SelectData relies on this to find the lot
            ' from the active row index, so rows must not be sorted or filtered apart from the
            ' list.
            spd1_Main.RowCount = .LotLst.Count
            For ii As Integer = 0 To .LotLst.Count - 1
                With .LotLst(ii)
                    spd1_Main.Cells(ii, enmCol.LOT_NO).Text = .LOT_NO
                    spd1_Main.Cells(ii, enmCol.LOT_RENBAN).Text = CStr(.LOT_RENBAN)
                    spd1_Main.Cells(ii, enmCol.SELL_BY_YMD).Text = .SELL_BY_YMD
                    spd1_Main.Cells(ii, enmCol.KIKAKU).Text = .KIKAKU
                    spd1_Main.Cells(ii, enmCol.BIKOU).Text = .BIKOU
                    spd1_Main.Cells(ii, enmCol.LOT_IN_YMD).Text = .LOT_IN_YMD
                    spd1_Main.Cells(ii, enmCol.LOT_GENTANKA).Text = .LOT_GENTANKA.ToString(gstrFmtTankaSyosuDisp)
                    spd1_Main.Cells(ii, enmCol.SirSur).Text = .SirSur.ToString(gstrFmtSurSyosuDisp)
                    spd1_Main.Cells(ii, enmCol.SirJur).Text = .SirJur.ToString(gstrFmtJurSyosuDisp)
                    spd1_Main.Cells(ii, enmCol.JituSur).Text = .JituSur.ToString(gstrFmtSurSyosuDisp)
                    spd1_Main.Cells(ii, enmCol.JituJur).Text = .JituJur.ToString(gstrFmtJurSyosuDisp)
                    spd1_Main.Cells(ii, enmCol.YukoSur).Text = .YukoSur.ToString(gstrFmtSurSyosuDisp)
                    spd1_Main.Cells(ii, enmCol.YukoJur).Text = .YukoJur.ToString(gstrFmtJurSyosuDisp)
                    ' Each lot whose LOT_RENBAN matches InitSel_LOT_RENBAN moves the active cell.
                    ' With duplicates the last match wins, and with no match the grid keeps its
                    ' default active cell.
                    If .LOT_RENBAN = FK13Lot.m_SansyoInfo.InitSel_LOT_RENBAN Then
                        spd1_Main.SetActiveCell(ii, 0)
                    End If
                End With
            Next

            ' The totals come from .Total as given, not summed from the rows shown.
            lblTotal.Text = "実在数 " & .Total.JituSur.ToString(gstrFmtSurSyosuDisp) &
                            "  実在重量 " & .Total.JituJur.ToString(gstrFmtJurSyosuDisp) &
                            "  有効数 " & .Total.YukoSur.ToString(gstrFmtSurSyosuDisp) &
                            "  有効重量 " & .Total.YukoJur.ToString(gstrFmtJurSyosuDisp)

            ' With no lots, or when the caller forbids a pick, the button stays off. SelectData
            ' then returns at once, whatever triggers it.
            btnSelect.Enabled = .CanSelect AndAlso .LotLst.Count > 0
        End With

    End Sub

    ''' <summary>
    ''' The active row's lot goes back to FK13Lot.ShowSansyo through m_SansyoInfo, and the dialog
    ''' closes.
    ''' </summary>
    Private Sub SelectData()
        Dim iRow As Integer = spd1_Main.ActiveRowIndex
        ' Leaving here sets nothing, so IsSelected keeps its earlier value. A disabled button, an
        ' active row of -1 and a row past the end of LotLst are all refused.
        If Not btnSelect.Enabled OrElse iRow < 0 OrElse iRow >= FK13Lot.m_SansyoInfo.LotLst.Count Then Exit Sub

        Dim lot As FK13Lot.gtypFK13LotMeisai = FK13Lot.m_SansyoInfo.LotLst(iRow)
        Dim sel As FK13Lot.gtypFK13SelLot = Nothing
        sel.Initialize()
        sel.LOT_NO = lot.LOT_NO
        sel.LOT_RENBAN = lot.LOT_RENBAN
        sel.SELL_BY_YMD = lot.SELL_BY_YMD
        sel.KIKAKU = lot.KIKAKU
        sel.BIKOU = lot.BIKOU
        sel.BIKOU2 = lot.BIKOU2
        sel.TANI_NM = lot.TANI_NM
        sel.Jur_TANI_NM = lot.Jur_TANI_NM
        sel.LOT_IN_YMD = lot.LOT_IN_YMD
        sel.LOT_GENTANKA = lot.LOT_GENTANKA
        sel.LOT_GENTANKA_JYU = lot.LOT_GENTANKA_JYU
        sel.JUR_HISSU_FL = lot.JUR_HISSU_FL
        sel.LOT_SIR_JUR = lot.SirJur
        sel.LOT_SIR_SUR = lot.SirSur
        ' Average weight per unit bought: SirJur 12.5 over SirSur 5 gives 2.5. A SirSur of 0 gives
        ' 0 instead of dividing by zero.
        sel.LOT_SIR_AvJUR = If(lot.SirSur = 0, 0D, lot.SirJur / lot.SirSur)

        ' The caller reads the pick from SelLot and IsSelected once the form closes, so both are
        ' set before Close.
        FK13Lot.m_SansyoInfo.SelLot = sel
        FK13Lot.m_SansyoInfo.IsSelected = True
        Me.Close()
    End Sub

End Class
