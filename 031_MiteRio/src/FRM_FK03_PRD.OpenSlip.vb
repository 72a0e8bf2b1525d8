' Drives a list form built on a FarPoint Spread grid (spd1_Main) bound to the DataSet m_ds.
' bgwKnsk runs the query in m_sSql on a worker thread, fills m_ds and binds the grid. SelectData
' copies the chosen rows into FK03Prd.m_SansyoInfo and closes the form. DenpyoHyouji disables the
' form and registers a program ID, then launches an external program for the active row. bgwKick
' then polls the C14_ACTIVE_PG table until that program's window handle appears, and re-enables
' the form. The worker threads pass error text to their completion handlers through the shared
' field m_sBgErrMsg.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread

Partial Public Class FRM_FK03_PRD
    Inherits System.Windows.Forms.Form

#Region "定数および変数の宣言"

    ''' <summary>
    ''' Column positions run consecutively from 0, so ColCnt equals the number of columns before it,
    ''' which is 12.
    ''' </summary>
    Private Enum colIdx As Integer
        LOG_FL_Dsp = 0                               'ログ済区分
        DEN_NO                                                'データNO
        DEN_YMD_Dsp                                        '伝票日付
        KANSEIHIN_CD                                       '製品コード
        KANSEIHIN_NM1                                    '製品名
        TAN_RM                                              '備考
        KIN                                                     '金額
        SUR
        JUR                                                     '数量
        LINE_CNT
        INPMAN_RM                                       '入力担当者名
        CHG_YMD                                           '更新年月日   
        ColCnt
    End Enum

#End Region

#Region "入力選択処理"
    ''' <summary>
    ''' Clears SelLst first so rows from an earlier call never remain. Grid row numbers are used
    ''' directly as row indexes into m_ds.Tables(0), so the grid's row order must match the table's.
    ''' </summary>
    Private Sub SelectData()

        Dim sErrMsg As String = ""
        Dim colData As FK03Prd.gtypFK03Prd = Nothing

        Try
            FK03Prd.m_SansyoInfo.SelLst.Clear()

            If m_InitialCond.CanMultiSelect = True Then
                If m_ds Is Nothing Then Exit Sub
                If m_ds.Tables.Count = 0 OrElse m_ds.Tables(0).Rows.Count = 0 OrElse spd1_Main.SelectionCount = 0 Then Exit Sub

                ' Each selection range adds rows Row through Row+RowCount-1. For example, a range
                ' starting at row 3 with RowCount 2 adds rows 3 and 4, in selection order.
                For Each sr As CellRange In spd1_Main.GetSelections
                    For R As Integer = sr.Row To sr.Row + sr.RowCount - 1
                        With m_ds.Tables(0).Rows(R)

                            FK03Prd.SetToStruct(m_ds.Tables(0).Rows(R), colData)

                            '選択された行をリストに追加
                            FK03Prd.m_SansyoInfo.SelLst.Add(colData)

                        End With
                    Next R
                Next sr
            Else
                If m_ds Is Nothing Then Exit Sub
                If m_ds.Tables.Count = 0 OrElse m_ds.Tables(0).Rows.Count = 0 OrElse spd1_Main.ActiveRowIndex < 0 Then Exit Sub
                With m_ds.Tables(0).Rows(spd1_Main.ActiveRowIndex)
                    FK03Prd.SetToStruct(m_ds.Tables(0).Rows(spd1_Main.ActiveRowIndex), colData)
                    '選択された行をリストに追加
                    FK03Prd.m_SansyoInfo.SelLst.Add(colData)
                End With
            End If

            ' IsSelected is set and the form closes only when at least one row was added;
            ' otherwise the form stays open.
            If FK03Prd.m_SansyoInfo.SelLst.Count > 0 Then
                FK03Prd.m_SansyoInfo.IsSelected = True
                Me.Close()
            End If

        Catch ex As System.Exception
            ' Frame 0 of a new StackTrace is the current method, so the message names this class
            ' and method. It is shown once, in Finally.
            With New StackTrace().GetFrame(0)
                sErrMsg = ex.Message & vbCrLf & vbCrLf & .GetMethod.ReflectedType.ToString & vbCrLf & .GetMethod.Name
            End With
        Finally
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try

    End Sub
#End Region

#Region "参照ボタンクリック処理"
    ''' <summary>
    ''' Launches the external viewer for the active row's DATA_NO. The form stays disabled after a
    ''' successful launch; bgwKick_RunWorkerCompleted re-enables it. Any Exit Sub inside Try still
    ''' runs Finally.
    ''' </summary>
    Private Sub DenpyoHyouji()
        Dim sErrMsg As String = ""
        Dim iRtn As Integer

        Dim sTargetDataNo As String = ""
        Dim sPrgPath As String = ""
        Dim sKidouOption As String = ""

        Dim sSysDate As String = ""
        Dim sSysTime As String = ""

        Dim bTopGamen As Boolean = False
        Dim bSetPgId As Boolean = False
        Dim bKick As Boolean = False

        Dim hdl As IntPtr

        Try
            Me.Enabled = False

            '表示データが選択されていない場合 
            If m_ds Is Nothing Then Exit Sub
            ' The command line passed to the program is company code, input person, terminal,
            ' terminal name, the literal 0 and this data number, separated by single spaces.
            If m_ds.Tables.Count = 0 OrElse m_ds.Tables(0).Rows.Count = 0 OrElse spd1_Main.ActiveRowIndex < 0 Then Exit Sub
            sTargetDataNo = CStr(m_ds.Tables(0).Rows(spd1_Main.ActiveRowIndex).Item("DATA_NO"))

            'パス編集
            Call Com05.Com05_PathBuild(FK01.gstrExeDirNm, C_PRDDSP_EXENAME, sPrgPath)
            ''商品振替参照(D61S)
            sKidouOption = FK01.gstrKaiCd & Chr(32) & _
                                    FK01.gstrInpMan & Chr(32) & _
                                    FK01.gstrTanmatu & Chr(32) & _
                                    FK01.gstrTanmatuName & Chr(32) & _
                                    0 & Chr(32) & _
                                    sTargetDataNo

            '自動起動する商品振替参照の起動中を調べる
            iRtn = CheckHyojiPG(C_PRDDSP_PGID, "商品振替参照", "詳細表示", sErrMsg)
            ' CheckHyojiPG returns 0 only when the target program is not running. A user cancel, a
            ' window error or a check failure all return a nonzero value and abort here.
            If iRtn <> 0 Then Exit Sub

            '自動起動して見つからない時、自動起動PGのウィンドウをトップへ
            hdl = Me.Handle
            ' Brings this form's own window to the front before the program ID is registered.
            If FK01.FK01_FncToTopGamen(hdl, sErrMsg) < 0 Then Exit Sub

            'PGID登録(自動起動PGをセット)
            iRtn = FK01.FK01_FncEntry_PGID(C_PRDDSP_PGID, sSysDate, sSysTime, sErrMsg, False)
            ' A return of 0 means this call registered the ID, so bSetPgId records ownership for
            ' the cleanup in Finally. A positive return means another terminal holds it, and
            ' sSysTime is placed in the message. A negative return keeps whatever text
            ' FK01_FncEntry_PGID put in sErrMsg.
            Select Case iRtn
                Case 0 'まだ無い場合 OK              
                    bSetPgId = True
                Case Is > 0
                    sErrMsg = "他の端末で 『" & sSysTime & "』 が起動されているため、" & vbCrLf & _
                                  "この端末で 『商品振替参照』 を起動することはできません。"
                Case Else
            End Select
            If iRtn <> 0 Then Exit Sub '商品振替参照の起動不可

            Dim P As Diagnostics.Process
            P = Process.Start(sPrgPath, sKidouOption)
            ' Process.Start returns Nothing when no new process was started. The registered ID is
            ' then released in Finally, because bKick is still False.
            If P Is Nothing Then
                sErrMsg = "『商品振替参照』の起動に失敗しました。"
                Exit Sub
            End If

            'kick成功
            bKick = True

            'ReadPgHandle 実行
            bgwKick.RunWorkerAsync()

            ' Setting this skips the Finally cleanup, so the form stays disabled and the
            ' registration stays in place for the launched program.
            bTopGamen = True

        Catch ex As Exception
            With New StackTrace().GetFrame(0)
                sErrMsg = ex.Message & vbCrLf & vbCrLf & .GetMethod.ReflectedType.ToString & vbCrLf & .GetMethod.Name
            End With
        Finally
            ' Cleanup runs only when the launch did not complete. It brings this form back to the
            ' front, re-enables it and shows any error.
            If bTopGamen = False Then
                hdl = Me.Handle
                Call FK01.FK01_FncToTopGamen(hdl, "")
                Me.Enabled = True
                If sErrMsg <> "" Then MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                '自分でセットしたPGIDを解除
                If bSetPgId = True AndAlso bKick = False Then
                    ' Releases the ID only if this call registered it and no process was started;
                    ' once the program runs, the registration is left in place.
                    iRtn = FK01.FK01_FncClear_PGID(C_PRDDSP_PGID, sErrMsg)
                    If iRtn <> 0 Then
                        MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End If
        End Try

    End Sub
#End Region


#Region " 開く 作業 "
    ''' <summary>
    ''' Runs on the worker thread. The result defaults to Err and changes only for Ok or Inv. Any
    ''' other return, or an exception, leaves the error text in m_sBgErrMsg for the completion
    ''' handler.
    ''' </summary>
    Private Sub bgwKnsk_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwKnsk.DoWork
        Try
            e.Result = Com01Def.Com01Err.Err 'デフォルトの結果

            ' Cleared on every run so that text from a previous query is not shown again.
            m_sBgErrMsg = ""

            Select Case FK01.gcnnMain.ExecuteAdapter(m_sSql, m_ds, "")
                Case Com01Def.Com01Err.Ok
                    e.Result = Com01Def.Com01Err.Ok
                Case Com01Def.Com01Err.Inv
                    e.Result = Com01Def.Com01Err.Inv
                Case Else
                    m_sBgErrMsg = "データの読み込みに失敗しました。"
            End Select

        Catch ex As System.Exception
            With New StackTrace().GetFrame(0)
                m_sBgErrMsg = ex.Message & vbCrLf & vbCrLf & .GetMethod.ReflectedType.ToString & vbCrLf & .GetMethod.Name
            End With
        End Try
    End Sub

    Private Sub bgwKnsk_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgwKnsk.ProgressChanged

    End Sub

    Private Sub bgwKnsk_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwKnsk.RunWorkerCompleted
        Dim sErrMsg As String = ""

        Dim bSuccess As Boolean = False

        Try

            ' Only -255 counts as a failure here, so both the Ok and Inv results continue to grid
            ' binding.
            If CInt(e.Result) = -255 Then
                If m_sBgErrMsg <> "" Then
                    sErrMsg = m_sBgErrMsg
                Else
                    sErrMsg = "バックグラウンド処理でエラーが発生しました。"
                End If
                Exit Sub
            End If

            'データソース
            spd1_Main.DataSource = m_ds

            With spd1_Main
                '件数があれば
                If .RowCount > 0 Then
                    ' In multi-select mode all rows are selected. In single-select mode,
                    ' m_nSelectRowIdx is kept only on a refresh-only query with a non-negative
                    ' index; otherwise row 0 becomes active.
                    If m_InitialCond.CanMultiSelect = True Then
                        '単数選択と複数選択とで全選択するかしないか選択するようにする
                        Call SelectRowsAllOrNone(True)
                    Else
                        '単数行選択
                        '単数行選択のときで、再表示の時、インデックスが取得できたとき
                        If m_RefreshOnly_On_Knsk = False OrElse _
                            m_nSelectRowIdx < 0 Then
                            'インデックスの設定ができないとき
                            '0行目を選択状態にする
                            m_nSelectRowIdx = 0
                        End If
                        Call .SetActiveCell(m_nSelectRowIdx, 0)
                        spd1.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)
                        Call .SetActiveCell(m_nSelectRowIdx, 0)
                    End If
                End If
            End With

            ' 参照ボタン設定
            btnSelect.Enabled = spd1_Main.RowCount > 0

            bSuccess = True

        Catch ex As System.Exception
            With New StackTrace().GetFrame(0)
                sErrMsg = ex.Message & vbCrLf & vbCrLf & .GetMethod.ReflectedType.ToString & vbCrLf & .GetMethod.Name
            End With
        Finally
            Try
                ' On failure the grid, m_ds and m_sSql are cleared. SelectData and DenpyoHyouji
                ' then exit at their m_ds Is Nothing checks.
                If bSuccess = False Then
                    spd1_Main.RowCount = 0
                    m_ds = Nothing
                    m_sSql = ""

                    btnSelect.Enabled = False
                End If
            Catch ex As Exception
            End Try

            Me.Enabled = True
            Me.Show()
            Try
                ' Focus goes to the grid when it has rows; otherwise it goes to the first tab-stop
                ' control after pnlJoken1.
                If spd1_Main.RowCount > 0 Then
                    spd1.Focus() 'データが存在する場合は、スプレッドにフォーカス
                Else
                    Call SelectNextControl(pnlJoken1, True, True, True, True)
                    Me.ActiveControl.Focus()
                End If
            Catch ex As Exception
            End Try

            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Sub
#End Region

#Region " ｷｯｸ 作業 "
    ''' <summary>
    ''' Polls every 100 ms. A return of 15 means no matching row with a nonzero HWND yet. clsCnt
    ''' allows 500 retries, so the 501st return of 15 leaves the loop after about 50 seconds of
    ''' sleep, still with result 0. A return of 0 ends the loop with result 0. Any other return
    ''' exits with -255 and the text from ReadPgHandle.
    ''' </summary>
    Private Sub bgwKick_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwKick.DoWork
        Dim iRtn As Integer
        Try
            e.Result = -255
            m_sBgErrMsg = ""
            Dim clsCnt As Integer = 0
            Do While True
                'Sleep 0.1秒
                Sleep(100)

                iRtn = Me.ReadPgHandle(C_PRDDSP_PGID, m_sBgErrMsg)

                If iRtn = 15 Then
                    clsCnt += 1
                    If clsCnt <= 500 Then Continue Do
                    Exit Do

                ElseIf iRtn <> 0 Then
                    'エラー
                    Exit Sub
                End If
                '機能起動中 
                '正常終了
                Exit Do

            Loop
            e.Result = 0

        Catch ex As System.Exception
            With New StackTrace().GetFrame(0)
                m_sBgErrMsg = ex.Message & vbCrLf & vbCrLf & .GetMethod.ReflectedType.ToString & vbCrLf & .GetMethod.Name
            End With
        End Try
    End Sub

    Private Sub bgwKick_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgwKick.ProgressChanged

    End Sub

    Private Sub bgwKick_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwKick.RunWorkerCompleted
        Dim sErrMsg As String = ""

        Try
            ' Any nonzero result shows the worker's message, or a generic one if it is empty.
            ' Finally always re-enables the form that DenpyoHyouji disabled.
            If CInt(e.Result) <> 0 Then

                If m_sBgErrMsg <> "" Then
                    sErrMsg = m_sBgErrMsg
                Else
                    sErrMsg = "バックグラウンド処理でエラーが発生しました。"
                End If
                Exit Sub
            End If

        Catch ex As System.Exception
            With New StackTrace().GetFrame(0)
                sErrMsg = ex.Message & vbCrLf & vbCrLf & .GetMethod.ReflectedType.ToString & vbCrLf & .GetMethod.Name
            End With
        Finally
            Me.Enabled = True
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Sub

#End Region

#Region " ＰＧの動きを確認 "
    ''' <summary>
    ''' Loops until the target program is not running. While FK01_FncCheckHyojiPG returns 15, the
    ''' program's window is brought to the front and the user is asked to close it; OK checks again
    ''' and Cancel stops. Returns 0 only for the not-running case; every other exit returns -255,
    ''' and PO_ErrMsg may be set.
    ''' </summary>
    Private Function CheckHyojiPG(ByVal PI_TargetPgId As String, _
                                  ByVal PI_TargetPgNm As String, _
                                  ByVal PI_SyoriNm As String, _
                                      ByRef PO_ErrMsg As String) As Integer

        Dim iRtn As Integer
        Dim ptrHWND As IntPtr

        Dim fncRtn As Integer = -255 'ERR

        Try

            PO_ErrMsg = ""

            Do

                '自動起動する商品振替参照の起動中を調べる
                iRtn = FK01.FK01_FncCheckHyojiPG(PI_TargetPgId, ptrHWND, PO_ErrMsg)

                Select Case iRtn
                    Case 0
                        fncRtn = 0
                        Exit Do
                    Case 15
                        '起動中の場合

                        '自動起動して見つからない時、自動起動PGのウィンドウをトップへ
                        If FK01.FK01_FncToTopGamen(ptrHWND, PO_ErrMsg) < 0 Then Exit Do

                        If MessageBox.Show( _
                                PI_TargetPgNm & "画面は表示中です。" & PI_TargetPgNm & "画面を閉じてからOKボタンをクリックしてください。" & vbCrLf & _
                                PI_SyoriNm & "をしない場合は「キャンセル」をクリックしてください", C_GAMEN_NAME, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
                            Exit Do
                        End If
                    Case Else
                        Exit Do
                End Select

            Loop

        Catch ex As Exception
            With New StackTrace().GetFrame(0)
                PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & .GetMethod.ReflectedType.ToString & vbCrLf & .GetMethod.Name
            End With
        End Try
        Return fncRtn

    End Function

    ''' <summary>
    ''' Queries C14_ACTIVE_PG for rows with a nonzero HWND that match this program ID, the current
    ''' terminal and the company. Single quotes are doubled inside the literals. Returns 0 when the
    ''' adapter returns 0, 15 when it returns Inv, and -255 for a blank ID, a read failure or an
    ''' exception.
    ''' </summary>
    Private Function ReadPgHandle(ByVal PI_PgId As String, ByRef PO_ErrMsg As String) As Integer

        Dim fncRtn As Integer = -255

        Dim rtn As Com01Def.Com01Err
        Dim dsTemp As DataSet = Nothing
        Dim sSql As String

        Try
            '初期化
            PO_ErrMsg = ""

            'トリム処理
            PI_PgId = Trim(PI_PgId)

            'チェック処理
            If PI_PgId = "" Then
                PO_ErrMsg = "プログラムIDが指定されていません。"
                Return fncRtn
            End If

            'SQLの設定
            sSql = ""
            sSql += "SELECT HWND "
            sSql += "FROM C14_ACTIVE_PG "
            sSql += "WHERE "
            sSql += " HWND <> 0 AND "
            sSql += " PG_ID = '" & Replace(PI_PgId, "'", "''") & "' AND "
            sSql += " TANID = '" & Replace(FK01.gstrTanmatu, "'", "''") & "' AND "
            sSql += " KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "' "

            'データセットのインスタンス化
            dsTemp = New DataSet

            'データの読み込み
            rtn = FK01.gcnnMain.ExecuteAdapter(sSql, dsTemp, "")

            ' Case 0 is deliberately empty, so it falls through to set the result to 0. The other
            ' cases return early, and the dataset is still disposed in Finally.
            Select Case CInt(rtn)
                Case 0
                Case Com01Def.Com01Err.Inv
                    fncRtn = 15
                    Return fncRtn
                Case Else
                    PO_ErrMsg = "起動PGテーブルの読み込みに失敗しました。"
                    Return fncRtn
            End Select

            fncRtn = 0

        Catch ex As Exception
            With New StackTrace().GetFrame(0)
                PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & .GetMethod.ReflectedType.ToString & vbCrLf & .GetMethod.Name
            End With
            Return fncRtn
        Finally
            '後始末

            Try
                If dsTemp IsNot Nothing Then
                    Call dsTemp.Dispose()
                    dsTemp = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

        'Return値の設定

        Return fncRtn

    End Function
#End Region

End Class
