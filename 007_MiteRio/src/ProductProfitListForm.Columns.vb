' Supports a product profit list form that writes rows into an Excel report through VBReport8.
' PrintKeisen draws a border grid around the most recently written block of rows and returns 0 on
' success or -255 on failure. The enums fix the column positions of the four list layouts,
' KeiStruct holds the running totals, and MyMode records how far the screen has progressed. The
' report control's Error event and the lower product code's Validated event are also handled here.
Imports AdvanceSoftware.VBReport8
Imports GrapeCity.Win.Editors

Partial Public Class ProductProfitListForm
    Inherits FRM_COM01_001

    ''' <summary>
    ''' [ワークシート] 明細一覧 罫線を引く
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PrintKeisen() As Integer
        Dim ErrExit As String = ""
        Dim RtnCode As Integer = -255
        Try
            With XlsxReport1
                Dim lkStyle As AdvanceSoftware.VBReport8.BorderStyle = AdvanceSoftware.VBReport8.BorderStyle.Thin
                Dim lkColor As xlColor = xlColor.Black
                Dim Mx As Integer = 1
                ' My is the first row of the block just written, found from the design start row
                ' plus the rows output so far; for example, with start row 5 and 3 rows output, My
                ' is 7.
                Dim My As Integer = m_Design_StartRow + m_xlsOutRowCount - 1
                Dim rightend As Integer = Mx + m_Design_Cols - 1
                ' Each block spans m_Design_Cols columns and m_Design_Rows rows; with 10 columns
                ' and 2 rows from row 7, the block runs from column 1 to 10 and from row 7 to 8.
                Dim bottomend As Integer = My + (m_Design_Rows - 1)
                ' A right line on every cell in the block draws the inner vertical separators; the
                ' following calls add the top, bottom, left and right outer edges.
                .Pos(Mx, My, rightend, bottomend).Attr.LineRight(lkStyle, lkColor)
                .Pos(Mx, My, rightend, My).Attr.LineTop(lkStyle, lkColor)
                .Pos(Mx, bottomend, rightend, bottomend).Attr.LineBottom(lkStyle, lkColor)
                .Pos(Mx, My, Mx, bottomend).Attr.LineLeft(lkStyle, lkColor)
                .Pos(rightend, My, rightend, bottomend).Attr.LineRight(lkStyle, lkColor)
            End With
            RtnCode = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            ' In a StackTrace created here, frame 0 is this method, so the message names the class
            ' and PrintKeisen.
            Dim sf As StackFrame = st.GetFrame(0)   '一番上のスタックフレームを取得する
            ErrExit = ex.Message & ControlChars.CrLf & ControlChars.CrLf & _
                        sf.GetMethod().ReflectedType.ToString() & ControlChars.CrLf & _
                        sf.GetMethod().Name
        Finally
            ' The error is shown in Finally, but only when an exception filled ErrExit; the caller
            ' still receives -255.
            If ErrExit <> "" Then
                MessageBox.Show(ErrExit, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try
        Return RtnCode
    End Function
    Private Sub XlsxReport1_Error(sender As Object, e As AdvanceSoftware.VBReport8.ReportErrorEventArgs) Handles XlsxReport1.Error
        ' Report errors are passed with the report control to the shared Com02 routine.
        Com02.Com02_JudgeVBReportError(Me.XlsxReport1, e)
    End Sub

    Private Sub txtTokskCdFr_Validated(sender As Object, e As System.EventArgs) Handles txtHinCdFr.Validated

        ' Codes are compared as strings, so an empty upper code, or "10" against "9", counts as
        ' smaller. In that case the upper code and its name are overwritten with the lower ones,
        ' so the range is never reversed.
        If txtHinCdTo.Text < txtHinCdFr.Text Then
            txtHinCdTo.Text = txtHinCdFr.Text
            ItemNameTo.Text = ItemNameFrom.Text
        End If
    End Sub

    ''' <summary>
    ''' カラム名称Enum（ドロップダウンデータソースカラム名）
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum enmCol
        ''' <summary>
        ''' Members are zero-based column positions, from 0 up to 13 for Ritu.
        ''' </summary>
        Cd
        Nm
        TanahouNm
        Zen_Sur
        Zen_Kin
        Sir_Sur
        Sir_Kin
        Uri_Sur
        Uri_Kin
        Kon_Sur
        Kon_Kin
        Genka
        Soneki
        Ritu
    End Enum

    ''' <summary>
    ''' Same as enmCol, but with incoming/outgoing and Prd pairs placed before sales, so Ritu moves
    ''' to 17.
    ''' </summary>
    Private Enum enmCol_Nyusyu
        Cd
        Nm
        TanahouNm
        Zen_Sur
        Zen_Kin
        Sir_Sur
        Sir_Kin
        NyuSyu_Sur
        NyuSyu_Kin
        Prd_Sur
        Prd_Kin
        Uri_Sur
        Uri_Kin
        Kon_Sur
        Kon_Kin
        Genka
        Soneki
        Ritu
    End Enum

    ''' <summary>
    ''' カラム名称Enum（ドロップダウンデータソースカラム名）
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum enmEigyoCol
        ''' <summary>
        ''' Sales quantity and amount come before the previous balance here, unlike enmCol.
        ''' </summary>
        Cd
        Nm
        TanahouNm
        Uri_Sur
        Uri_Kin
        Zen_Sur
        Zen_Kin
        Sir_Sur
        Sir_Kin
        Kon_Sur
        Kon_Kin
        Genka
        Soneki
        Ritu
    End Enum

    ''' <summary>
    ''' カラム名称Enum（ドロップダウンデータソースカラム名）
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum enmEigyoCol_Nyusyu
        ''' <summary>
        ''' This is the enmEigyoCol order with the incoming/outgoing and Prd pairs added, so Ritu is
        ''' at 17.
        ''' </summary>
        Cd
        Nm
        TanahouNm
        Uri_Sur
        Uri_Kin
        Zen_Sur
        Zen_Kin
        Sir_Sur
        Sir_Kin
        NyuSyu_Sur
        NyuSyu_Kin
        Prd_Sur
        Prd_Kin
        Kon_Sur
        Kon_Kin
        Genka
        Soneki
        Ritu
    End Enum

    ''' <summary>
    ''' Holds one running total for each numeric column in the layouts.
    ''' </summary>
    Public Structure KeiStruct
        Public Zen_Zan_Sur_Kei As Decimal
        Public Zen_Zan_Kin_Kei As Decimal
        Public Sir_Sur_Kei As Decimal
        Public Sir_Kin_Kei As Decimal
        Public NyuSyu_Sur_Kei As Decimal
        Public NyuSyu_Kin_Kei As Decimal
        Public Prd_Sur_Kei As Decimal
        Public Prd_Kin_Kei As Decimal
        Public Uri_Sur_Kei As Decimal
        Public Uri_Kin_Kei As Decimal
        Public Kon_Zan_Sur_Kei As Decimal
        Public Kon_Zan_Kin_Kei As Decimal
        Public Genka_Kei As Decimal
        Public Soneki_Kei As Decimal
        Public Ritu_Kei As Decimal

        ''' <summary>
        ''' 数値項目を初期化
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Initialize()
            ' Initialize must be called before totals are built up again, because the fields keep
            ' their earlier sums until then.
            Me.Zen_Zan_Sur_Kei = 0
            Me.Zen_Zan_Kin_Kei = 0
            Me.Sir_Sur_Kei = 0
            Me.Sir_Kin_Kei = 0
            Me.NyuSyu_Sur_Kei = 0
            Me.NyuSyu_Kin_Kei = 0
            Me.Prd_Sur_Kei = 0
            Me.Prd_Kin_Kei = 0
            Me.Uri_Sur_Kei = 0
            Me.Uri_Kin_Kei = 0
            Me.Kon_Zan_Sur_Kei = 0
            Me.Kon_Zan_Kin_Kei = 0
            Me.Genka_Kei = 0
            Me.Soneki_Kei = 0
            Me.Ritu_Kei = 0
        End Sub
    End Structure

    ''' <summary>
    ''' 処理状態
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum MyMode
        ''' <summary>
        ''' InitErr being 0 makes it the enum's default value.
        ''' </summary>
        InitErr = 0         '初期処理NG
        Init = 1            '初期処理完了
        Hyoji = 2           '一覧表示済み
    End Enum

End Class
