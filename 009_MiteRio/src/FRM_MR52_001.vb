' Shows the change history of one record, looked up by the code typed into txtCd, as a vertical
' grid with one sheet row per field. ShowData asks MDL_MR52_001.GetData for a DataSet whose "Main"
' table holds one history row per entry and whose "Sub" table holds after-images matched by
' counter. It then hands off to MoveRecord, which pages through Main by the shared index m_rowIdx.
' For each entry it fills the grid, colours fields that differ from the after-image or from the
' previous entry, and sets the counter and the Prev/After buttons. The constructor must prepare
' the sheet through SetSpdDefine before Load sets the Init mode. Window size, position and three
' column widths are saved to the program's ini file on closing and restored on the next load.
Option Explicit On

Imports GrapeCity.Win.Editors

Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

''' <summary>
''' The F5 to F11 handlers further down override hooks declared by FRM_COM01_001; most of them do
''' nothing on this screen.
''' </summary>
Public Class FRM_MR52_001
    Inherits FRM_COM01_001
  '------------------------------------------------------------------------------------------------------------------------
  '   商品履歴照会
  '   
  '   Comp    1.0.2018.0  2018/07/
  '------------------------------------------------------------------------------------------------------------------------
#Region "クラス定数定義"
  ''' <summary>
  ''' Name under which SetSpdDefine registers the left-aligned text style on spd1.
  ''' </summary>
  Private Const C_STYLENAME_TEXT As String = "styText"
  ''' <summary>
  ''' Name of the right-aligned currency style that SetSpdDefine registers, with range 0 to
  ''' 999999999.
  ''' </summary>
  Private Const C_STYLENAME_INTEGER As String = "styNum"

#End Region

#Region "列挙型クラス定義"
  ''' <summary>
  ''' Screen states applied by SubChangeMode: InitErr hides the work panel, Init waits for a code,
  ''' Show reveals the grid.
  ''' </summary>
  Private Enum MyMode
    InitErr
    Init
    Show
  End Enum

  ''' <summary>
  ''' Column indexes of spd1_Sheet1, counted from 0, so Columns(2), (3) and (4) in Load and
  ''' FormClosing are MainVal, AftVal and Setumei. FieldNm holds the DataRow column name that each
  ''' sheet row displays.
  ''' </summary>
  Private Enum enmCol
    FieldNm
    FieldKm
    MainVal
    AftVal
    Setumei
  End Enum

#End Region

#Region "クラス変数定義"
  ''' <summary>
  ''' Filled again by GetData on every query; ShowData takes the Main and Sub tables from it.
  ''' </summary>
  Private m_ds As New DataSet
  ''' <summary>
  ''' Index into m_dtMain of the entry on screen; it is meaningful only after ShowData has loaded
  ''' the tables, and MoveRecord keeps it between 0 and Rows.Count - 1.
  ''' </summary>
  Private m_rowIdx As Integer
  ''' <summary>
  ''' History rows paged by MoveRecord; LOG_FL in each row decides how the row is shown.
  ''' </summary>
  Private m_dtMain As DataTable
  ''' <summary>
  ''' After-image rows; MoveRecord finds one by matching its CNTER to a Main row's NEW_CNTER.
  ''' </summary>
  Private m_dtSub As DataTable
  ''' <summary>
  ''' Written as the last step of SubChangeMode, after any mode switch.
  ''' </summary>
  Private m_mode As MyMode
#End Region

#Region "コンストラクタ"
  ''' <summary>
  ''' コンストラクタ
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()

    ' この呼び出しはデザイナーで必要です。
    InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化を追加します。
    Const THIS_METHOD_NAME As String = "New"  'InnerMethodName変更
    ' A non-empty strMsg is the error flag: the Finally block shows it and marks the dialog as
    ' aborted.
    Dim strMsg As String = ""

    Try
      Me.Text = lblFrmTitle.Text       'フォームタイトル
      pnlFoot.SendToBack()            'ファンクションバー
      pnlTitle.SendToBack()           'タイトル

      ' Both the panel and the grid fill the space left between the title and function-key panels
      ' that were sent to the back above.
      Me.pnl1.Dock = DockStyle.Fill
      Me.spd1.Dock = DockStyle.Fill

      'スプレッドの初期化
      If Me.SetSpdDefine <> 0 Then Exit Sub

      '変数の初期化
      Me.txtCd.Text = ""
      ' The labels start empty until MoveRecord shows an entry.
      Me.lblLogFl.Text = ""
      Me.lblInpman.Text = ""
      Me.txtUpdTime.Text = ""
      ' Same layout MoveRecord produces with two width-3 numbers around the slash.
      Me.lblCounter.Text = "  0/  0"
      Me.btnAfter.Enabled = False
      Me.btnPrev.Enabled = False
      '
      Me.spd1_Sheet1.SetActiveCell(0, enmCol.MainVal)
      Me.spd1.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)

    Catch ex As Exception
      ' Frame 0 of a new StackTrace is the current method, so the message names the type and
      ' method in which the exception was caught; every Catch block in this form builds its
      ' message this way.
      Dim st As New StackTrace()
      Dim sf As StackFrame = st.GetFrame(0)
      strMsg = ex.Message & vbCrLf & vbCrLf &
               sf.GetMethod.ReflectedType.ToString & vbCrLf &
               sf.GetMethod.Name
    Finally
      ' Abort tells the code that opened the form that construction failed, for example when an
      ' exception occurs while preparing the sheet.
      If strMsg <> "" Then
        MessageBox.Show(strMsg, "商品履歴照会",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation)

        '初期化失敗
        Me.DialogResult = Windows.Forms.DialogResult.Abort
      End If
    End Try
  End Sub

#End Region

#Region "フォームメソッド"
  ''' <summary>
  ''' Form Load処理
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub FRM_MR52_001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Const THIS_METHOD_NAME As String = "FRM_MR52_EIDO_Load"
    Dim strMsg As String = ""
    Dim strVal As String = ""
    Dim intRtn As Integer

    Try
      Dim StrPgID As String = gstrPgID
      'フォーム表示の時に環境変数を更新

      intRtn = FK01_UpdateActivePG(StrPgID, Me.Handle, strMsg)
      If intRtn < 0 Then
        Exit Sub
      End If

      'ショートカットの設定
      Call SetShortcuts(Me, GcShortcut1, {"txtCd"}, True)

      'ウィンドウ位置、サイズ復元
      '双方向参照 – WindowState
      If Com05_IniGet(gstrMyPgIniFullPath,
                      Me.Name,
                      "WindowState",
                      strVal) = 0 And strVal <> "" Then
        ' Both this comparison and FormClosing convert the FormWindowState with CStr, so the
        ' stored text and the compared text use the same format. When the saved state is
        ' Minimized, size and position are not restored, but column widths still are.
        If strVal = CStr(FormWindowState.Maximized) Then
          '前回が最大化の場合、最大化
          Me.WindowState = FormWindowState.Maximized
        ElseIf strVal <> CStr(FormWindowState.Minimized) Then
          '双方向参照 – GamenWidth
          If Com05_IniGet(gstrMyPgIniFullPath,
                          Me.Name,
                          "GamenWidth",
                          strVal) = 0 And strVal <> "" Then
            ' CInt throws on a non-numeric ini value; the Catch then shows the message, and
            ' SubChangeMode(Init) below is not reached.
            Me.Width = CInt(strVal)
          End If
          '双方向参照 – GamenHeight
          If Com05_IniGet(gstrMyPgIniFullPath,
                          Me.Name,
                          "GamenHeight",
                          strVal) = 0 And strVal <> "" Then
            Me.Height = CInt(strVal)
          End If
          '双方向参照 – GamenTop
          If Com05_IniGet(gstrMyPgIniFullPath,
                          Me.Name,
                          "GamenTop",
                          strVal) = 0 And strVal <> "" Then
            Me.Top = CInt(strVal)
          End If
          '双方向参照 – GamenLeft
          If Com05_IniGet(gstrMyPgIniFullPath,
                          Me.Name,
                          "GamenLeft",
                          strVal) = 0 And strVal <> "" Then
            Me.Left = CInt(strVal)
          End If
        End If

        '一覧の列幅復元
        '双方向参照 – ColWidthMain
        If Com05_IniGet(gstrMyPgIniFullPath,
                        Me.Name,
                        "ColWidthMain",
                        strVal) = 0 And strVal <> "" Then
          ' Column 2 is MainVal, so the saved "ColWidthMain" key restores the before or new-value
          ' column.
          Me.spd1_Sheet1.Columns(2).Width = CInt(strVal)
        End If
        '双方向参照 – ColWidthSub
        If Com05_IniGet(gstrMyPgIniFullPath,
                        Me.Name,
                        "ColWidthSub",
                        strVal) = 0 And strVal <> "" Then
          ' Column 3 is AftVal, the after-change column.
          Me.spd1_Sheet1.Columns(3).Width = CInt(strVal)
        End If
        '双方向参照 – ColWidthSetumei
        If Com05_IniGet(gstrMyPgIniFullPath,
                        Me.Name,
                        "ColWidthSetumei",
                        strVal) = 0 And strVal <> "" Then
          ' Column 4 is Setumei, the locked column.
          Me.spd1_Sheet1.Columns(4).Width = CInt(strVal)
        End If
      End If

      ' Runs only when every restore step succeeded; it shows the header panel, keeps the grid
      ' hidden and puts focus on txtCd.
      Call Me.SubChangeMode(MyMode.Init)

    Catch ex As Exception
      Dim st As New StackTrace()
      Dim sf As StackFrame = st.GetFrame(0)
      strMsg = ex.Message & vbCrLf & vbCrLf &
               sf.GetMethod.ReflectedType.ToString & vbCrLf &
               sf.GetMethod.Name
    Finally
      If strMsg <> "" Then
        MessageBox.Show(strMsg, "商品履歴照会",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation)
      End If
      '
    End Try
  End Sub

  ''' <summary>
  ''' フォームを閉じるときに発生する処理
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub FRM_MR52_001_FormClosing(sender As Object, e As FormClosingEventArgs) _
            Handles MyBase.FormClosing

    '双方向参照 – WindowState
    Com05_IniSet(gstrMyPgIniFullPath,
                 Me.Name,
                 "WindowState",
                 CStr(Me.WindowState))
    '双方向参照 – GamenWidth
    Com05_IniSet(gstrMyPgIniFullPath,
                 Me.Name,
                 "GamenWidth",
                 CStr(Me.Width))
    '双方向参照 – GamenHeight
    Com05_IniSet(gstrMyPgIniFullPath,
                 Me.Name,
                 "GamenHeight",
                 CStr(Me.Height))
    '双方向参照 – GamenTop
    Com05_IniSet(gstrMyPgIniFullPath,
                 Me.Name,
                 "GamenTop",
                 CStr(Me.Top))
    '双方向参照 – GamenLeft
    Com05_IniSet(gstrMyPgIniFullPath,
                 Me.Name,
                 "GamenLeft",
                 CStr(Me.Left))

    '一覧の列幅保存
    '双方向参照 – ColWidthMain
    Com05_IniSet(gstrMyPgIniFullPath,
                 Me.Name,
                 "ColWidthMain",
                 CStr(Me.spd1_Sheet1.Columns(2).Width))
    '双方向参照 – ColWidthSub
    Com05_IniSet(gstrMyPgIniFullPath,
                 Me.Name,
                 "ColWidthSub",
                 CStr(Me.spd1_Sheet1.Columns(3).Width))
    '双方向参照 – ColWidthSetumei
    Com05_IniSet(gstrMyPgIniFullPath,
                 Me.Name,
                 "ColWidthSetumei",
                 CStr(Me.spd1_Sheet1.Columns(4).Width))

  End Sub


  ''' <summary>
  ''' キーが押されたときの処理
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub FRM_MR52_001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    ' While a custom control's dropdown is open, keys are left to that control.
    If GetCustomControlIsDroppedDown(ActiveControl) = True Then Exit Sub

    If Me.Enabled = True Then
      Select Case e.KeyCode
        Case Keys.Enter
          Select Case ActiveControl.Name
          End Select
      End Select
    End If
  End Sub

  ''' <summary>
  ''' スプレッド初期化処理
  ''' </summary>
  ''' <remarks></remarks>
  Private Function SetSpdDefine() As Integer

    Const THIS_METHOD_NAME As String = "SetSpdDefine"
    Dim strMsg As String = ""
    Dim intRtn As Integer = -255


    '------------------------------------------------------------
    '初期処理
    '------------------------------------------------------------
    Try

      ' Sheet behaviour is set here once, before the named styles are added to the active sheet.
      Me.spd1.TabStripPolicy = TabStripPolicy.AsNeeded
      SpdComm.SetFocusIndicator(Me.spd1)                                    '選択範囲の色分を設定
      SpdComm.ChangeInputmap(Me.spd1)                                       'セル入力モード設定
      ' Together with the Single selection policy and Cell unit below, the user can select only
      ' one cell at a time.
      Me.spd1.SelectionBlockOptions = SelectionBlockOptions.None            '複数範囲の固定
      Me.spd1.ActiveSheet.ReferenceStyle = ReferenceStyle.R1C1
      Me.spd1.TextTipPolicy = TextTipPolicy.Floating
      With Me.spd1.ActiveSheet.Models.Selection
        .SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single
        .SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Cell
      End With
      Me.spd1.ActiveSheet.OperationMode = OperationMode.Normal

      '-------------------ActiveSheet単位に設定-------------
      '名前付きスタイル追加　文字列
      intRtn = SpdComm.AddNamedStyle_Text(Me.spd1,
                                          C_STYLENAME_TEXT,
                                          strMsg,
                                          255,
                                          True,
                                          CellHorizontalAlignment.Left,
                                          CellVerticalAlignment.Center)
      ' On failure strMsg carries the reason; Exit Function still runs Finally, which shows it,
      ' and the function returns the initial -255.
      If intRtn <> 0 Then Exit Function

      '名前付きスタイル追加  数値（金額）
      intRtn = SpdComm.AddNamedStyle_Currency(Me.spd1,
                                              C_STYLENAME_INTEGER,
                                              0,
                                              0,
                                              999999999,
                                              True,
                                              strMsg,
                                              True,
                                              True,
                                              True,
                                              CellHorizontalAlignment.Right,
                                              CellVerticalAlignment.Center,
                                              LeadingZero.UseRegional)
      ' Same failure handling as the text style; the constructor stops initialising on any
      ' non-zero return.
      If intRtn <> 0 Then Exit Function

      With Me.spd1_Sheet1
        '行見出しに項目名を表示する.
        For i As Integer = 0 To .RowCount - 1
          .RowHeader.Cells(i, 0).Text = .Cells(i, 1).Text
        Next


        '表示項目指定

        '非表示項目設定
        Me.spd1_Sheet1.Columns(enmCol.FieldNm).Visible = False
        Me.spd1_Sheet1.Columns(enmCol.FieldKm).Visible = False

        '操作不可列
        Me.spd1_Sheet1.Columns(enmCol.Setumei).BackColor = lockedBackColor
      End With


      '------------------------------------------------------------
      '終了処理
      '------------------------------------------------------------
      intRtn = 0

    Catch ex As Exception
      '------------------------------------------------------------
      'キャッチした時の処理
      '------------------------------------------------------------
      Dim st As New StackTrace()
      Dim sf As StackFrame = st.GetFrame(0)
      strMsg = ex.Message & vbCrLf & vbCrLf &
               sf.GetMethod.ReflectedType.ToString & vbCrLf &
               sf.GetMethod.Name
    Finally
      '------------------------------------------------------------
      '確定処理
      '------------------------------------------------------------
      If strMsg <> "" Then
        MessageBox.Show(strMsg, "商品履歴照会",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation)
      End If
      '
    End Try

    ' 0 only when both styles were added and the sheet set up without an exception, otherwise
    ' -255.
    Return intRtn

  End Function

#End Region

#Region "サブルーチン"
  ''' <summary>
  ''' 画面初期化処理
  ''' </summary>
  ''' <param name="PI_Mode"></param>
  ''' <remarks></remarks>
  Private Sub SubChangeMode(ByVal PI_Mode As MyMode)

    Const THIS_METHOD_NAME As String = "SubChangeMode"
    Dim strMsg As String = ""

    Try
      Select Case PI_Mode
        ' Hides the whole work panel and puts F5 to F11 out of use, leaving no input possible.
        Case MyMode.InitErr
          Me.pnl1.Visible = False
          Me.SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
          Me.SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
          Me.SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
          Me.SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
          Me.SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
          Me.SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
          Me.SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)
          '画面入力不可
        Case MyMode.Init
          ' The grid stays hidden until MoveRecord has filled it and switched to Show.
          Me.pnl1.Visible = True
          Me.pnlHd.Visible = True
          Me.spd1.Visible = False
          Me.SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
          Me.SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
          Me.SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
          Me.SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
          Me.SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
          Me.SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
          Me.SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)
          Me.ActiveControl = Me.txtCd
        ' Show changes only the grid's visibility; the labels and buttons were already set by
        ' MoveRecord.
        Case MyMode.Show
          Me.spd1.Visible = True
        Case Else
          ' Reached only for an integer cast to MyMode outside its three members.
          strMsg = "入力パラメータが不正です。" &
                   "PI_Mode = " & CStr(PI_Mode)
      End Select

      '最後にモード記録するように仕様変更(BUGNo68)
      m_mode = PI_Mode

    Catch ex As Exception
      Dim st As New StackTrace()
      Dim sf As StackFrame = st.GetFrame(0)
      strMsg = ex.Message & vbCrLf & vbCrLf &
               sf.GetMethod.ReflectedType.ToString & vbCrLf &
               sf.GetMethod.Name
    Finally
      If strMsg <> "" Then
        MessageBox.Show(strMsg, "商品履歴照会",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation)
      End If
      '
    End Try
  End Sub

  ''' <summary>
  ''' Clears the sheet, disables the form with a wait cursor and progress animation, then starts
  ''' bgWorkerHyoji; the form stays disabled until other code re-enables it. It returns 0 once the
  ''' worker is started.
  ''' </summary>
  Private Function FncShowItiran() As Integer
    Const THIS_METHOD_NAME As String = "FncShowItiran"
    Dim strMsg As String = ""
    Dim intRtn As Integer = -255

    Try
      '初期化
      Me.Enabled = False
      Cursor = Cursors.WaitCursor
      Me.Ani_ProgressRev1.StartDsp()

      ' Setting RowCount to 0 removes every row, including the field rows that MoveRecord loops
      ' over.
      Me.spd1_Sheet1.RowCount = 0

      Me.bgWorkerHyoji.RunWorkerAsync()

      intRtn = 0

    Catch ex As Exception
      Dim st As New StackTrace()
      Dim sf As StackFrame = st.GetFrame(0)
      strMsg = ex.Message & vbCrLf & vbCrLf &
               sf.GetMethod.ReflectedType.ToString & vbCrLf &
               sf.GetMethod.Name

      ' The UI is restored only on failure, because on success the background worker is still
      ' running.
      Me.Enabled = True
      Cursor = Cursors.Default
      Me.Ani_ProgressRev1.EndDsp()
    Finally
      If strMsg <> "" Then
        MessageBox.Show(strMsg, "商品履歴照会",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation)
        ' After a failure the screen is locked in InitErr mode.
        Call SubChangeMode(MyMode.InitErr)

      End If
    End Try

    Return intRtn

  End Function

  ''' <summary>
  ''' F5押下時の処理
  ''' </summary>
  ''' <remarks></remarks>
  Protected Overrides Sub SubF5Syori()

  End Sub

  ''' <summary>
  ''' F6押下時の処理
  ''' </summary>
  ''' <remarks></remarks>
  Protected Overrides Sub SubF6Syori()
    Const THIS_METHOD_NAME As String = "SubF6Syori"
    Dim strMsg As String = ""

    Try

    Catch ex As Exception
      Dim st As New StackTrace()
      Dim sf As StackFrame = st.GetFrame(0)
      strMsg = ex.Message & vbCrLf & vbCrLf &
               sf.GetMethod.ReflectedType.ToString & vbCrLf &
               sf.GetMethod.Name
    Finally
      ' The form, cursor and progress animation are restored in Finally whatever happens in the
      ' Try.
      Me.Enabled = True

      Cursor = Cursors.Default
      Me.Ani_ProgressRev1.EndDsp()

      If strMsg <> "" Then
        MessageBox.Show(strMsg, "商品履歴照会",
                MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
      End If
    End Try

  End Sub

  ''' <summary>
  ''' F7押下時の処理
  ''' </summary>
  ''' <remarks></remarks>
  Protected Overrides Sub SubF7Syori()

  End Sub

  ''' <summary>
  ''' F8押下時の処理
  ''' </summary>
  ''' <remarks></remarks>
  Protected Overrides Sub SubF8Syori()

  End Sub

  ''' <summary>
  ''' F9押下時の処理
  ''' </summary>
  ''' <remarks></remarks>
  Protected Overrides Sub SubF9Syori()

  End Sub

  ''' <summary>
  ''' F10押下時の処理
  ''' </summary>
  ''' <remarks></remarks>
  Protected Overrides Sub SubF10Syori()

  End Sub

  ''' <summary>
  ''' F11押下時の処理
  ''' </summary>
  ''' <remarks></remarks>
  Protected Overrides Sub SubF11Syori()

  End Sub

#End Region


#Region "コントロールイベント"

  Private Sub btnHyoji_Click(sender As Object, e As EventArgs) Handles btnHyoji.Click

    Const THIS_METHOD_NAME As String = "btnHyoji_Click"  'イベント名
    Dim strMsg As String = ""


    Try
      ' With an empty code, ShowSansyo opens the txtCd lookup, given a Space key event, instead of
      ' querying.
      If Me.txtCd.Text <> "" Then
        Call ShowData()
      Else
        Me.txtCd.ShowSansyo(New KeyEventArgs(Keys.Space))
      End If

    Catch ex As Exception
      Dim st As New StackTrace()
      Dim sf As StackFrame = st.GetFrame(0)
      strMsg = ex.Message & vbCrLf & vbCrLf &
               sf.GetMethod.ReflectedType.ToString & vbCrLf &
               sf.GetMethod.Name
    Finally
      ' Restores the enabled state, cursor and animation even though this handler did not change
      ' them.
      Me.Enabled = True

      Cursor = Cursors.Default
      Me.Ani_ProgressRev1.EndDsp()

      If strMsg <> "" Then
        MessageBox.Show(strMsg, "商品履歴照会",
                MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
      End If
    End Try
  End Sub

  Private Sub ShowData()

    Const THIS_METHOD_NAME As String = "ShowData"
    Dim strMsg As String = ""

    Try
      ' A negative result stops here, but Finally still shows any message GetData placed in
      ' strMsg.
      If MDL_MR52_001.GetData(txtCd.Text, m_ds, strMsg) < 0 Then
        Exit Sub
      End If

      ' Emptiness is judged by the first table of the DataSet, while the rows themselves are read
      ' from the tables named Main and Sub.
      If m_ds.Tables(0).Rows.Count = 0 Then
        '表示クリア
        Me.lblLogFl.Text = ""
        Me.lblInpman.Text = ""
        Me.txtUpdTime.Text = ""
        Me.lblCounter.Text = "  0 /   0"
        Me.btnAfter.Enabled = False
        Me.btnPrev.Enabled = False

        ' With no history the previous entry's values stay in the sheet but are hidden, and the
        ' code is selected so it can be retyped.
        Me.spd1.Visible = False
        MessageBox.Show("変更履歴はありませんでした",
                "商品履歴照会",
                MessageBoxButtons.OK,
                MessageBoxIcon.Information)
        Me.ActiveControl = Me.txtCd
        Me.txtCd.SelectAll()
        Exit Sub
      End If

      ' Both tables are taken again for each query, and MoveRecord resets m_rowIdx, so nothing
      ' from the previous code carries over.
      m_dtMain = m_ds.Tables("Main")
      m_dtSub = m_ds.Tables("Sub")

      ' EndRec falls into MoveRecord's Case Else, which shows the last row of Main first.
      Call MoveRecord(enmRec.EndRec)

    Catch ex As Exception
      Dim st As New StackTrace()
      Dim sf As StackFrame = st.GetFrame(0)
      strMsg = ex.Message & vbCrLf & vbCrLf &
               sf.GetMethod.ReflectedType.ToString & vbCrLf &
               sf.GetMethod.Name
    Finally
      Me.Enabled = True

      Cursor = Cursors.Default
      Me.Ani_ProgressRev1.EndDsp()

      If strMsg <> "" Then
        MessageBox.Show(strMsg, "商品履歴照会",
                MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
      End If
    End Try

  End Sub

  ''' <summary>
  ''' Navigation targets for MoveRecord; EndRec has no case of its own and uses Case Else.
  ''' </summary>
  Private Enum enmRec
    TopRec
    EndRec
    PrevRec
    NextRec
  End Enum

  ''' <summary>
  ''' Sets m_rowIdx from the target, then chooses the after-image (drSub) and the previous state
  ''' (drMinus) for that entry. It writes every field row of the grid, recolours both value columns,
  ''' and updates the counter, the who and when fields, and the buttons. Any exception is shown, and
  ''' focus goes to the grid if it is visible, otherwise back to txtCd.
  ''' </summary>
  Private Sub MoveRecord(ByVal PI_iti As enmRec)
    Const THIS_METHOD_NAME As String = "MoveRecord"
    Dim strMsg As String = ""

    Try

      Select Case PI_iti
        Case enmRec.PrevRec
          'エラー対策
          If m_rowIdx <> 0 Then
            ' At index 0, Prev only disables its button and returns without redrawing.
            m_rowIdx -= 1
          Else
            Me.btnPrev.Enabled = False
            Exit Sub
          End If

        Case enmRec.NextRec
          ' With 5 rows and m_rowIdx 4, Next disables btnAfter and returns, leaving the display as
          ' it was.
          If m_rowIdx <> m_dtMain.Rows.Count - 1 Then
            m_rowIdx += 1
          Else
            Me.btnAfter.Enabled = False
            Exit Sub
          End If

        Case enmRec.TopRec
          ' An empty Main table leaves the index and display unchanged.
          If m_dtMain.Rows.Count <> 0 Then
            m_rowIdx = 0
          Else
            Exit Sub
          End If
        Case Else
          If m_dtMain.Rows.Count <> 0 Then
            m_rowIdx = m_dtMain.Rows.Count - 1
          Else
            Exit Sub
          End If
      End Select

      Dim drMain As System.Data.DataRow
      Dim drSub As System.Data.DataRow
      Dim drMinus As System.Data.DataRow

      drMain = m_dtMain.Rows(m_rowIdx)
      ' A LOG_FL value that matches none of the three cases changes nothing here, so lblLogFl
      ' keeps its previous text, and the checks below that read lblLogFl.Text see that text.
      Select Case CInt(drMain.Item("LOG_FL"))
        Case MstDef.defLogFl.Add
          Me.lblLogFl.Text = "新規"
          Me.lblLogFl.ForeColor = Color.Blue
          ' AftVal appears only for change entries; new and delete entries show one value column
          ' with its label changed.
          Me.spd1_Sheet1.Columns(enmCol.AftVal).Visible = False
          Me.spd1_Sheet1.Columns(enmCol.MainVal).Label = "新規登録"
        Case MstDef.defLogFl.UpdBefore
          Me.lblLogFl.Text = "変更"
          Me.lblLogFl.ForeColor = Color.Green
          Me.spd1_Sheet1.Columns(enmCol.AftVal).Visible = True
          Me.spd1_Sheet1.Columns(enmCol.MainVal).Label = "変更前"
        Case MstDef.defLogFl.Del
          Me.lblLogFl.Text = "削除"
          Me.lblLogFl.ForeColor = Color.Red
          Me.spd1_Sheet1.Columns(enmCol.AftVal).Visible = False
          Me.spd1_Sheet1.Columns(enmCol.MainVal).Label = "削除内容"
      End Select

      drSub = Nothing
      '変更データの場合は変更後データを取得
      If Me.lblLogFl.Text = "変更" Then

        Dim drSubArr() As DataRow

        ' With NEW_CNTER 15 the filter is "CNTER = 15", and the first matching Sub row becomes the
        ' after-image. With no match drSub stays Nothing and the AftVal cells are not rewritten.
        ' CInt throws on a DBNull NEW_CNTER.
        drSubArr = m_dtSub.Select("CNTER = " & CStr(CInt(drMain.Item("NEW_CNTER"))))
        If drSubArr.Length > 0 Then
          drSub = drSubArr(0)
        End If
      End If

      'マイナスデータ
      drMinus = Nothing
      ' For change and delete entries after the first, the previous Main row is the baseline for
      ' highlighting. If that row is itself a change entry, its after-image from Sub is used
      ' instead, so the comparison is against the state left by the previous change.
      If m_rowIdx <> 0 Then
        If Me.lblLogFl.Text = "変更" Or Me.lblLogFl.Text = "削除" Then
          drMinus = m_dtMain.Rows(m_rowIdx - 1)
          Dim logFlMinus As MstDef.defLogFl
          logFlMinus = CInt(drMinus.Item("LOG_FL"))

          If logFlMinus <> 0 Then
            If logFlMinus = MstDef.defLogFl.UpdBefore Then
              Dim drSubMinusArr() As DataRow
              drSubMinusArr = m_dtSub.Select("CNTER = " & CStr(CInt(drMinus.Item("NEW_CNTER"))))
              If drSubMinusArr.Length > 0 Then
                drMinus = drSubMinusArr(0)
              End If
            End If
          End If
        End If
      End If


      Dim i As Integer
      Dim fieldNm As String
      '一覧に明細表示
      For i = 0 To Me.spd1_Sheet1.RowCount - 1
        fieldNm = Me.spd1_Sheet1.Cells(i, enmCol.FieldNm).Text
        Me.spd1_Sheet1.Cells(i, enmCol.MainVal).Text = drMain.Item(fieldNm).ToString

        Select Case fieldNm
          ' The three code fields are shown with their matching _RM name trimmed in brackets; for
          ' example, code "01" with a name padded by trailing blanks shows as "01 (name)".
          Case "SOUKO_CD"
            Me.spd1_Sheet1.Cells(i, enmCol.MainVal).Text = drMain.Item(fieldNm).ToString & " (" & drMain.Item("SOUKO_RM").ToString().Trim() & ")"
          Case "TOKSK_CD"
            Me.spd1_Sheet1.Cells(i, enmCol.MainVal).Text = drMain.Item(fieldNm).ToString & " (" & drMain.Item("TOKSK_RM").ToString().Trim() & ")"
          Case "SIRSK_CD"
            Me.spd1_Sheet1.Cells(i, enmCol.MainVal).Text = drMain.Item(fieldNm).ToString & " (" & drMain.Item("SIRSK_RM").ToString().Trim() & ")"
          Case Else
            Me.spd1_Sheet1.Cells(i, enmCol.MainVal).Text = drMain.Item(fieldNm).ToString
        End Select

        'AftVal
        If Not drSub Is Nothing Then
          Select Case fieldNm
            Case "SOUKO_CD"
              Me.spd1_Sheet1.Cells(i, enmCol.AftVal).Text = drSub.Item(fieldNm).ToString & " (" & drSub.Item("SOUKO_RM").ToString().Trim() & ")"
            Case "TOKSK_CD"
              Me.spd1_Sheet1.Cells(i, enmCol.AftVal).Text = drSub.Item(fieldNm).ToString & " (" & drSub.Item("TOKSK_RM").ToString().Trim() & ")"
            Case "SIRSK_CD"
              Me.spd1_Sheet1.Cells(i, enmCol.AftVal).Text = drSub.Item(fieldNm).ToString & " (" & drSub.Item("SIRSK_RM").ToString().Trim() & ")"
            Case Else
              Me.spd1_Sheet1.Cells(i, enmCol.AftVal).Text = drSub.Item(fieldNm).ToString
          End Select

          ' The comparison uses the raw field values, not the display text with the name appended,
          ' so only a change of the code itself highlights the row.
          If drMain.Item(fieldNm).ToString <> drSub.Item(fieldNm).ToString Then

            ' Changed fields are marked in the after column; the else branch resets the colours,
            ' because cell colours persist from the previous entry.
            Me.spd1_Sheet1.Cells(i, enmCol.AftVal).BackColor = Color.MistyRose
            Me.spd1_Sheet1.Cells(i, enmCol.AftVal).ForeColor = Color.Red
          Else
            Me.spd1_Sheet1.Cells(i, enmCol.AftVal).BackColor = Color.White
            Me.spd1_Sheet1.Cells(i, enmCol.AftVal).ForeColor = Color.Black
          End If
        End If

        'MinusColor
        If Not drMinus Is Nothing Then
          ' MainVal is highlighted where this entry differs from the previous state. Without a
          ' baseline (first entry or a new entry) the colours are reset to white and black.
          If drMain.Item(fieldNm).ToString <> drMinus.Item(fieldNm).ToString Then
            Me.spd1_Sheet1.Cells(i, enmCol.MainVal).BackColor = Color.LightCyan
            Me.spd1_Sheet1.Cells(i, enmCol.MainVal).ForeColor = Color.Blue
          Else
            Me.spd1_Sheet1.Cells(i, enmCol.MainVal).BackColor = Color.White
            Me.spd1_Sheet1.Cells(i, enmCol.MainVal).ForeColor = Color.Black
          End If
        Else
          Me.spd1_Sheet1.Cells(i, enmCol.MainVal).BackColor = Color.White
          Me.spd1_Sheet1.Cells(i, enmCol.MainVal).ForeColor = Color.Black
        End If
      Next

      ' Both numbers are right-aligned to width 3; for example, index 4 of 12 rows gives "  5/
      ' 12".
      Me.lblCounter.Text =
             String.Format("{0,3}", m_rowIdx + 1) &
             "/" & String.Format("{0,3}", m_dtMain.Rows.Count)


      ' Who and when are read from the after-image when LOG_FL is 1 and a Sub row matched. drSub is
      ' assigned above only for the 変更 case with a matching Sub row. CDate on a DBNull MNT_YMD
      ' throws into the Catch.
      If CInt(drMain.Item("LOG_FL")) = 1 AndAlso drSub IsNot Nothing Then
        Me.lblInpman.Text = drSub("INP_NM").ToString
        Me.txtUpdTime.Text = CDate(drSub("MNT_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
      Else
        Me.lblInpman.Text = drMain("INP_NM").ToString
        Me.txtUpdTime.Text = CDate(drMain("MNT_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
      End If

      ' Prev is enabled only when an earlier entry exists.
      If m_rowIdx = 0 Then
        Me.btnPrev.Enabled = False
      Else
        Me.btnPrev.Enabled = True
      End If

      ' After is enabled only when a later entry exists; this is the same bound that NextRec
      ' checks.
      If m_rowIdx = m_dtMain.Rows.Count - 1 Then
        Me.btnAfter.Enabled = False
      Else
        Me.btnAfter.Enabled = True
      End If

      ' Switching to Show makes the grid visible only now that all cells are filled.
      Call SubChangeMode(MyMode.Show)

    Catch ex As Exception
      Dim st As New StackTrace()
      Dim sf As StackFrame = st.GetFrame(0)
      strMsg = ex.Message & vbCrLf & vbCrLf &
               sf.GetMethod.ReflectedType.ToString & vbCrLf &
               sf.GetMethod.Name
    Finally

      If strMsg <> "" Then
        MessageBox.Show(strMsg, "商品履歴照会",
                MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
      End If

      ' If an exception came before the Show switch, the grid can still be hidden, so focus
      ' returns to the code box instead.
      If Me.spd1.Visible = True Then
        Me.ActiveControl = Me.spd1
      Else
        Me.ActiveControl = Me.txtCd
        Me.txtCd.SelectAll()
      End If

    End Try
  End Sub

  'コード入力でEnter押下時の処理
  Private Sub txtCd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCd.KeyDown
    If e.KeyCode = Keys.Enter Then
      ' Enter is marked handled here, and an empty code does nothing, unlike the display button,
      ' which opens the lookup.
      e.Handled = True
      If txtCd.Text <> "" Then
        Call ShowData()
      End If
    End If
  End Sub

  Private Sub txtCd_SansyoSelected(ByRef sender As Object, ByVal Cd As String) Handles txtCd.SansyoSelected
    ' Runs the same query as Enter once the lookup has filled txtCd.
    If txtCd.Text <> "" Then
      Call ShowData()
    End If
  End Sub

  Private Sub btnAfter_Click(sender As Object, e As EventArgs) Handles btnAfter.Click
    ' Moves one entry later; at the last entry MoveRecord only disables this button.
    Call MoveRecord(enmRec.NextRec)
  End Sub

  Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
    ' Moves one entry earlier; at the first entry MoveRecord only disables this button.
    Call MoveRecord(enmRec.PrevRec)
  End Sub


#End Region

End Class
