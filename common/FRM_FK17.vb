Imports System.Data.SqlClient

''' <summary>
''' 予定確認：請求先の回収予定（R13_KAISYU_YOTEI）、または支払先の決済予定（R23_KESAI_YOTEI）を、予定日の順に見せる。
''' 得意先登録・仕入先登録が開く。
''' </summary>
Public Class FRM_FK17

    Private ReadOnly m_IsToksk As Boolean
    Private ReadOnly m_Cd As String
    Private ReadOnly m_IsOyaCd As Boolean

    ''' <param name="PI_IsToksk">True：得意先（回収予定）、False：仕入先（決済予定）</param>
    ''' <param name="PI_Cd">請求先・支払先のコード（PI_IsOyaCd が False なら得意先・仕入先のコード）</param>
    ''' <param name="PI_IsOyaCd">True：PI_Cd が請求先・支払先のコード。False：得意先・仕入先のコードで、その請求先・支払先の予定を見せる</param>
    Public Sub New(ByVal PI_IsToksk As Boolean, ByVal PI_Cd As String, ByVal PI_IsOyaCd As Boolean)
        InitializeComponent()
        m_IsToksk = PI_IsToksk
        ' A Nothing code becomes "".
        m_Cd = If(PI_Cd, "").Trim()
        m_IsOyaCd = PI_IsOyaCd
        Me.Text = If(PI_IsToksk, "予定確認（回収予定）", "予定確認（支払予定）")
        lblOya.Text = If(PI_IsToksk, "請求先", "支払先")
    End Sub

    Private Sub FRM_FK17_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strErrMsg As String = ""
        ' On failure the message is shown, but the form still opens with whatever was filled in
        ' before the error.
        If ShowYotei(strErrMsg) < 0 Then
            MessageBox.Show(strErrMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>請求先・支払先の名称と予定を読んで一覧にする。件数、または -255（PO_ErrMsg）。</summary>
    Private Function ShowYotei(ByRef PO_ErrMsg As String) As Integer
        ' These five names are chosen once, so one query flow serves both the customer side and
        ' the supplier side.
        Dim mstTbl As String = If(m_IsToksk, "M32_TOKSK", "M42_SIRSK")
        Dim mstCd As String = If(m_IsToksk, "TOKSK_CD", "SIRSK_CD")
        Dim oyaCd As String = If(m_IsToksk, "SEQSK_CD", "SIHSK_CD")
        Dim nmCol As String = If(m_IsToksk, "TOKSK_NM1", "SIRSK_NM1")
        Dim ytTbl As String = If(m_IsToksk, "R13_KAISYU_YOTEI", "R23_KESAI_YOTEI")
        Dim cd As String = m_Cd
        Dim tbl As DataTable = Nothing

        '得意先・仕入先のコードのときは、その請求先・支払先
        If Not m_IsOyaCd Then
            ' Reads the SEQSK_CD or SIHSK_CD of the given customer or supplier. If there is no
            ' such row, cd stays as the given code.
            If ReadTable("SELECT " & oyaCd & " AS CD FROM " & mstTbl & " WHERE KAISYA_CD = @KAISYA_CD AND " & mstCd & " = @CD",
                         cd, tbl, PO_ErrMsg) < 0 Then Return -255
            If tbl.Rows.Count > 0 Then cd = CStr(tbl.Rows(0)("CD")).Trim()
        End If
        ' Shows the code the schedule is actually read for, which may differ from m_Cd.
        lblOyaCd.Text = cd
        ' The name is read from the same master by cd, so the billing or payee party is a row of
        ' M32_TOKSK or M42_SIRSK itself. A missing row leaves the name blank.
        If ReadTable("SELECT " & nmCol & " AS NM FROM " & mstTbl & " WHERE KAISYA_CD = @KAISYA_CD AND " & mstCd & " = @CD",
                     cd, tbl, PO_ErrMsg) < 0 Then Return -255
        lblOyaNm.Text = If(tbl.Rows.Count > 0, CStr(tbl.Rows(0)("NM")).Trim(), "")

        ' The LEFT JOIN keeps schedule rows that have no method row; the name is then ''. Rows are
        ' ordered by due date, then closing date.
        If ReadTable("SELECT Y.SIME_YMD, Y.YOTEI_YMD, Y.KAISYU_CD, ISNULL(K.KAISYU_NM, '') AS KAISYU_NM, Y.YOTEI_KIN" &
                     " FROM " & ytTbl & " Y LEFT JOIN M23_KAISYU K ON K.KAISYA_CD = Y.KAISYA_CD AND K.KAISYU_CD = Y.KAISYU_CD AND K.GYO_NO = 1" &
                     " WHERE Y.KAISYA_CD = @KAISYA_CD AND Y." & oyaCd & " = @CD ORDER BY Y.YOTEI_YMD, Y.SIME_YMD",
                     cd, tbl, PO_ErrMsg) < 0 Then Return -255

        dgvYotei.Rows.Clear()
        For Each row As DataRow In tbl.Rows
            ' The method shows as "code name" and is trimmed again, so a missing name leaves just
            ' the code. Amounts get thousands separators, for example 1234567 becomes "1,234,567".
            dgvYotei.Rows.Add(Com06_DayFmt(CStr(row("SIME_YMD"))), Com06_DayFmt(CStr(row("YOTEI_YMD"))),
                              (CStr(row("KAISYU_CD")).Trim() & " " & CStr(row("KAISYU_NM")).Trim()).Trim(),
                              CDec(row("YOTEI_KIN")).ToString("#,##0"))
        Next
        ' The no-data label shows only for an empty schedule.
        lblNone.Visible = (tbl.Rows.Count = 0)
        Return tbl.Rows.Count
    End Function

    Private Function ReadTable(ByVal PI_Sql As String, ByVal PI_Cd As String, ByRef PO_Table As DataTable, ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        ' Every query gets the same two parameters, @KAISYA_CD and @CD. The caller reuses one
        ' table variable across its three reads.
        If FK01.gcnnMain.ExecuteAdapter(PI_Sql, ds, "", New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd), New SqlParameter("@CD", PI_Cd)) < 0 Then
            PO_ErrMsg = Me.Text & "の読み込みに失敗しました" & vbCrLf & FK01.gcnnMain.ErrMsg
            Return -255
        End If
        PO_Table = ds.Tables(0)
        Return 0
    End Function

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
