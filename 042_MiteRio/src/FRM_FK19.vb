Option Explicit On

''' <summary>
''' 倉庫登録：倉庫を指定して、その倉庫の倉庫別商品在庫マスタ（M53_SOUKO_HIN）にまだない使用中の商品を
''' 一覧し（商品コードの範囲で絞れる）、チェックした商品をまとめて登録する（一つのトランザクション）。
''' </summary>
Public Class FRM_FK19
    Inherits Form

    Private Const C_TITLE As String = "倉庫登録"

    ''' <summary>
    ''' This is created in the constructor on FK01.gcnnMain. The search and the inserts both go
    ''' through it, and its m_Com01 carries the transaction in btnTouroku_Click.
    ''' </summary>
    Private m_clsHin As CLS_M52_Hin

    Friend WithEvents txtSoukoCd As Ctl_GcCdBox
    Friend WithEvents txtHinCdFr As Ctl_GcCdBox
    Friend WithEvents txtHinCdTo As Ctl_GcCdBox
    Friend WithEvents lstHin As CheckedListBox
    Friend WithEvents btnHyoji As Button
    Friend WithEvents btnTouroku As Button
    Friend WithEvents btnClose As Button
    Private lblSouko As Label
    Private lblSoukoRm As Label
    Private lblHinCd As Label
    Private lblKara As Label
    Private lblKensu As Label

    ' 一覧に出している倉庫と商品コード（lstHin の項目と同じ順）
    Private m_SoukoCd As String = ""
    ''' <summary>
    ''' Index i here matches item i of lstHin because both are filled in the same loop. That lets
    ''' btnTouroku_Click turn CheckedIndices into codes. ReadOnly fixes only the reference, so the
    ''' list is cleared and refilled.
    ''' </summary>
    Private ReadOnly m_HinCd As New List(Of String)

    Public Sub New()
        InitializeComponent()
        m_clsHin = New CLS_M52_Hin(FK01.gcnnMain)
    End Sub

    Private Sub InitializeComponent()
        Me.lblSouko = New Label() : Me.lblSoukoRm = New Label() : Me.lblHinCd = New Label()
        Me.lblKara = New Label() : Me.lblKensu = New Label()
        Me.txtSoukoCd = New Ctl_GcCdBox() : Me.txtHinCdFr = New Ctl_GcCdBox() : Me.txtHinCdTo = New Ctl_GcCdBox()
        Me.lstHin = New CheckedListBox()
        Me.btnHyoji = New Button() : Me.btnTouroku = New Button() : Me.btnClose = New Button()
        Me.SuspendLayout()

        Me.lblSouko.Text = "倉庫" : Me.lblSouko.SetBounds(12, 14, 80, 20)
        Me.txtSoukoCd.Name = "txtSoukoCd" : Me.txtSoukoCd.SetBounds(96, 14, 90, 20)
        Me.txtSoukoCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Souko
        Me.txtSoukoCd.orgLabelRm = Me.lblSoukoRm
        Me.lblSoukoRm.Name = "lblSoukoRm" : Me.lblSoukoRm.SetBounds(192, 14, 220, 20)

        Me.lblHinCd.Text = "商品ｺｰﾄﾞ" : Me.lblHinCd.SetBounds(12, 40, 80, 20)
        Me.txtHinCdFr.Name = "txtHinCdFr" : Me.txtHinCdFr.SetBounds(96, 40, 120, 20)
        Me.lblKara.Text = "～" : Me.lblKara.SetBounds(220, 40, 20, 20)
        Me.txtHinCdTo.Name = "txtHinCdTo" : Me.txtHinCdTo.SetBounds(244, 40, 120, 20)
        For Each box As Ctl_GcCdBox In New Ctl_GcCdBox() {Me.txtSoukoCd, Me.txtHinCdFr, Me.txtHinCdTo}
            If box IsNot Me.txtSoukoCd Then box.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Hin
            box.Format = "Aa9#"
            box.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None
            box.ImeMode = ImeMode.Disable
        Next
        Me.btnHyoji.Name = "btnHyoji" : Me.btnHyoji.Text = "表示" : Me.btnHyoji.SetBounds(376, 37, 80, 26)

        Me.lstHin.Name = "lstHin"
        Me.lstHin.CheckOnClick = True
        Me.lstHin.SetBounds(12, 72, 444, 300)
        Me.lblKensu.Name = "lblKensu" : Me.lblKensu.SetBounds(12, 378, 200, 20)

        Me.btnTouroku.Name = "btnTouroku" : Me.btnTouroku.Text = "登録" : Me.btnTouroku.SetBounds(282, 400, 84, 30)
        Me.btnTouroku.Enabled = False
        Me.btnClose.Name = "btnClose" : Me.btnClose.Text = "閉じる" : Me.btnClose.SetBounds(372, 400, 84, 30)
        Me.btnClose.DialogResult = DialogResult.Cancel

        Dim i As Integer = 0
        For Each ctl As Control In New Control() {Me.lblSouko, Me.txtSoukoCd, Me.lblSoukoRm, Me.lblHinCd, Me.txtHinCdFr, Me.lblKara,
                                                  Me.txtHinCdTo, Me.btnHyoji, Me.lstHin, Me.lblKensu, Me.btnTouroku, Me.btnClose}
            ctl.TabIndex = i
            i += 1
            Me.Controls.Add(ctl)
        Next

        Me.Name = "FRM_FK19"
        Me.Text = C_TITLE
        Me.Font = New Font("ＭＳ ゴシック", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.ClientSize = New Size(468, 442)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.CancelButton = Me.btnClose
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>指定の倉庫にまだ登録されていない商品を一覧する</summary>
    Private Sub btnHyoji_Click(sender As Object, e As EventArgs) Handles btnHyoji.Click
        Dim msg As String = ""
        Dim names As New List(Of String)
        Try
            ' The list is cleared before any check. A failed or empty search then leaves no stale
            ' items and the register button disabled.
            lstHin.Items.Clear()
            m_HinCd.Clear()
            btnTouroku.Enabled = False
            lblKensu.Text = ""

            txtSoukoCd.CdCheck()
            ' The name label is the box's orgLabelRm. A code that CdCheck leaves without a name is
            ' therefore refused just like an empty one.
            If Trim(txtSoukoCd.Text) = "" OrElse lblSoukoRm.Text = "" Then
                msg = "倉庫を指定して下さい。"
                Me.ActiveControl = txtSoukoCd
                Exit Try
            End If
            ' The code is saved here so registration uses the warehouse that was searched, even if
            ' the box is edited afterwards.
            m_SoukoCd = Trim(txtSoukoCd.Text)

            ' The call fills m_HinCd and names in parallel. A negative result exits with the
            ' message the call put in msg.
            Dim rtn As Integer = m_clsHin.GetHin_NotSoukoRegist(m_SoukoCd, Trim(txtHinCdFr.Text), Trim(txtHinCdTo.Text), m_HinCd, names, msg)
            If rtn < 0 Then Exit Try
            For i As Integer = 0 To m_HinCd.Count - 1
                ' Items are added checked, so by default every listed product is registered.
                lstHin.Items.Add(m_HinCd(i) & "  " & names(i), True)
            Next
            lblKensu.Text = "未登録の商品：" & m_HinCd.Count & "件"
            btnTouroku.Enabled = m_HinCd.Count > 0

        Catch ex As Exception
            msg = ex.Message
        Finally
            If msg <> "" Then MessageBox.Show(msg, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>チェックした商品を倉庫別商品在庫マスタに登録する（全件か、なにもしないか）</summary>
    Private Sub btnTouroku_Click(sender As Object, e As EventArgs) Handles btnTouroku.Click
        Dim msg As String = ""
        Dim inTrans As Boolean = False
        Dim cnt As Integer = 0
        Try
            If lstHin.CheckedIndices.Count = 0 Then
                msg = "登録する商品をチェックして下さい。"
                Exit Try
            End If

            If m_clsHin.m_Com01.BeginTrans() <> Com01Def.Com01Err.Ok Then
                msg = "トランザクションの開始に失敗しました。"
                Exit Try
            End If
            inTrans = True
            For Each idx As Integer In lstHin.CheckedIndices
                ' The first failed insert exits with its message, and Finally then rolls back. For
                ' example, with three items checked and the second one failing, none are stored.
                If m_clsHin.FncInsertSoukoHin(m_HinCd(idx), m_SoukoCd, False, msg) < 0 Then Exit Try
                cnt += 1
            Next
            m_clsHin.m_Com01.Commit()
            ' The flag is cleared after Commit so Finally does not roll back committed rows. For
            ' the same reason, it is set only after BeginTrans succeeds.
            inTrans = False

            MessageBox.Show(cnt & "件の商品を倉庫に登録しました。", C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Running the search again drops the products just registered, since only those the
            ' warehouse still lacks are listed.
            btnHyoji_Click(Nothing, Nothing)

        Catch ex As Exception
            msg = ex.Message
        Finally
            If inTrans Then m_clsHin.m_Com01.RollBack()
            If msg <> "" Then MessageBox.Show(msg, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

End Class
