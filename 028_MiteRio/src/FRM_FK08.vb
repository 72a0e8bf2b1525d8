Imports FarPoint.Win.Spread

''' <summary>
''' 単価計算ダイアログ: lists the candidate prices that FK08.ShowUriTnkBox / ShowSirTnkBox put in
''' FK08.m_FK08Info (the visible rows), with the rate applied to the rows marked IsUseKakeRate, and
''' hands the chosen price back through m_FK08Info.SelectedTnk/IsSelected.
''' </summary>
Partial Public Class FRM_FK08

    ''' <summary>
    ''' Title shown on the error box when setting up the grid throws in the constructor.
    ''' </summary>
    Private Const C_GAMEN_NAME As String = "単価計算"

    '列
    Private Enum enmCol
        ''' <summary>
        ''' Each member's position is its column index, and the column count is the number of
        ''' members, so adding a member here adds a grid column.
        ''' </summary>
        Title
        TrkTnk
    End Enum

    ''' <summary>表示行ごとの m_FK08Info.Rows の番号</summary>
    Private ReadOnly m_RowIdx As New List(Of Integer)

    Public Sub New()

        Call InitializeComponent()
        ' Passes SelectData as the action for the grid and the select button, so a choice made
        ' either way goes through the same checks.
        SetSelectKeys(Me, spd1, btnSelect, btnCancel, AddressOf SelectData)

        Dim sErrMsg As String = ""
        Try
            With spd1_Main
                .OperationMode = OperationMode.RowMode
                .ColumnCount = [Enum].GetValues(GetType(enmCol)).Length
                .RowCount = 0
                .ColumnHeader.Cells(0, enmCol.Title).Text = "単価種類"
                .Columns(enmCol.Title).Width = 220
                .ColumnHeader.Cells(0, enmCol.TrkTnk).Text = "単価"
                .Columns(enmCol.TrkTnk).Width = 120
                .Columns(enmCol.TrkTnk).HorizontalAlignment = CellHorizontalAlignment.Right
            End With
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            sErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            ' The message names this method through stack frame 0. Abort tells the caller the
            ' dialog could not be set up.
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End Try

    End Sub

    ''' <summary>行の単価：掛率を使う行は掛率を掛けて端数処理した値</summary>
    Private Function RowTnk(ByVal PI_Idx As Integer) As Decimal
        With FK08.m_FK08Info
            Dim tnk As gtypFK08TnkInfo = .Rows(PI_Idx).TrkTnk
            If Not tnk.IsUseKakeRate Then Return tnk.Kin
            ' Example: Kin 1000 with TKA_KAKE_RATE 85 gives 850, which is then rounded to
            ' gKetaTANKA_SYOSU_DISP decimals in the KNG_HSU_FL mode. Rows that don't use the rate
            ' return Kin unchanged.
            Return COM07_RoundDecimal(tnk.Kin * .TKA_KAKE_RATE / 100, gKetaTANKA_SYOSU_DISP, CType(.KNG_HSU_FL, Com07_RoundKbn), False)
        End With
    End Function

    Private Sub FRM_FK08_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        With FK08.m_FK08Info
            ' A case price shows ケース単価, a weight price 重量単価, and any other value 数量単価.
            lblTankaFl.Text = If(.TANKA_FL = genmTankaFl.parCase, "ケース単価", If(.TANKA_FL = genmTankaFl.parJur, "重量単価", "数量単価")) &
                              "  " & If(.ZeiType = FK08ZeiType.Komi, "税込", "税抜")
            lblKakeRate.Text = If(.TokKakeRate, "得意先商品別掛率 ", "掛率 ") & .TKA_KAKE_RATE & "%"

            ' The list is rebuilt on every load, so grid row r always maps to Rows(m_RowIdx(r)).
            ' Example: visibility F, T, T gives {1, 2}, and hidden rows get no grid row.
            m_RowIdx.Clear()
            For ii As Integer = 0 To .Rows.Length - 1
                If .Rows(ii).IsVisible Then m_RowIdx.Add(ii)
            Next
            spd1_Main.RowCount = m_RowIdx.Count
            For r As Integer = 0 To m_RowIdx.Count - 1
                Dim idx As Integer = m_RowIdx(r)
                ' The " ※" suffix marks rows whose price has the rate applied.
                spd1_Main.Cells(r, enmCol.Title).Text = (.Rows(idx).Title & If(.Rows(idx).TrkTnk.IsUseKakeRate, " ※", ""))
                spd1_Main.Cells(r, enmCol.TrkTnk).Text = RowTnk(idx).ToString(gstrFmtTankaSyosuDisp)
                ' When InitRowIdx points at a hidden row, no active cell is set here.
                If idx = .InitRowIdx Then spd1_Main.SetActiveCell(r, 0)
            Next
        End With

    End Sub

    ''' <summary>選択行の単価を m_FK08Info に返して閉じる（選択できない行は何もしない）</summary>
    Private Sub SelectData()
        Dim iRow As Integer = spd1_Main.ActiveRowIndex
        ' This guards against an empty grid or no active row.
        If iRow < 0 OrElse iRow >= m_RowIdx.Count Then Exit Sub
        Dim idx As Integer = m_RowIdx(iRow)
        If Not FK08.m_FK08Info.Rows(idx).TrkTnk.CanSelect Then Exit Sub

        ' The same rate-applied value shown in the grid is handed back, so the caller receives
        ' exactly the displayed price.
        FK08.m_FK08Info.SelectedTnk = RowTnk(idx)
        FK08.m_FK08Info.IsSelected = True
        Me.Close()
    End Sub

End Class
