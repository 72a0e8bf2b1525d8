Option Explicit On

''' <summary>
''' 商品登録　複写：複写先の新しい商品コードを指定する。登録済みのコード（大文字・小文字だけが違う
''' コードを含む）とシステムで使用するコードは受け付けない。OK で閉じ、コードは txtNewHinCd.Text。
''' </summary>
Public Class FRM_M52_004
    Inherits Form

    Friend WithEvents txtNewHinCd As Ctl_GcColorText
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button
    Private lblNewHinCd As Label

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblNewHinCd = New Label()
        Me.txtNewHinCd = New Ctl_GcColorText()
        Me.btnOk = New Button()
        Me.btnCancel = New Button()
        Me.SuspendLayout()

        Me.lblNewHinCd.Name = "lblNewHinCd"
        Me.lblNewHinCd.Text = "新しい商品ｺｰﾄﾞ"
        Me.lblNewHinCd.TextAlign = ContentAlignment.MiddleLeft
        Me.lblNewHinCd.SetBounds(12, 18, 110, 20)

        Me.txtNewHinCd.Name = "txtNewHinCd"
        Me.txtNewHinCd.Format = "Aa9#"
        Me.txtNewHinCd.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None
        Me.txtNewHinCd.ImeMode = ImeMode.Disable
        Me.txtNewHinCd.MaxLength = 14
        Me.txtNewHinCd.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtNewHinCd.SetBounds(126, 18, 150, 20)
        Me.txtNewHinCd.TabIndex = 0

        Me.btnOk.Name = "btnOk"
        Me.btnOk.Text = "複写"
        Me.btnOk.SetBounds(96, 56, 86, 28)
        Me.btnOk.TabIndex = 1

        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Me.btnCancel.SetBounds(190, 56, 86, 28)
        Me.btnCancel.TabIndex = 2

        Me.Name = "FRM_M52_004"
        Me.Text = "商品登録　複写"
        Me.Font = New Font("ＭＳ ゴシック", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.ClientSize = New Size(292, 96)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.Controls.AddRange(New Control() {Me.lblNewHinCd, Me.txtNewHinCd, Me.btnOk, Me.btnCancel})
        Me.ResumeLayout(False)
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim msg As String = ""
        ' The trimmed code is used for every check and is written back on success.
        Dim cd As String = Trim(txtNewHinCd.Text)
        Dim lst As New List(Of CLS_M52_Hin.gtypHin)

        Try
            If cd = "" Then
                msg = "商品ｺｰﾄﾞを入力して下さい。"
                Exit Try
            End If

            ' These are codes reserved by the system, which cannot be used as a copy target.
            If cd = FK01.gunyZEI_CD OrElse cd = FK01.gunyNEBIKI_CD OrElse
               cd = FK01.gunyHIN_CD_KANZEI OrElse cd = FK01.gunyHIN_CD_SYOKEIHI Then
                msg = "指定されたコードはシステムで使用するため、登録できません"
                Exit Try
            End If

            With MDL_M52_Main.m_clsHin
                .m_Joken.Initialize()
                ' All usage states are searched, so a code that is registered but unused still
                ' counts as taken.
                .m_Joken.SiyoKbn = MstDef.defFindSiyoKbn.All
                .m_Joken.Cd1 = cd
                .m_Joken.Cd2 = cd
                Dim rtn As Integer = .GetHin(lst, msg)
                If rtn < 0 Then Exit Try
                ' FNC_OK means an exact match was found for the range Cd1 = Cd2 = cd.
                If rtn = Com01Def.FNC_OK Then
                    msg = "指定されたｺｰﾄﾞは既に登録されています。" & vbCrLf & "同じｺｰﾄﾞで登録する事は出来ません。"
                    Exit Try
                End If

                rtn = .CheckCd_Lower(cd, msg)
                If rtn < 0 Then
                    ' Only -100 gets the case-difference message. Other negative results keep the
                    ' message CheckCd_Lower returned.
                    If rtn = -100 Then msg = "大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません"
                    Exit Try
                End If
            End With

            txtNewHinCd.Text = cd
            ' Setting DialogResult closes the modal dialog. The caller then reads
            ' txtNewHinCd.Text.
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception
            msg = ex.Message
        Finally
            If msg <> "" Then
                MessageBox.Show(msg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' After any error the dialog stays open and focus returns to the code box for
                ' correction.
                Me.ActiveControl = txtNewHinCd
            End If
        End Try
    End Sub

End Class
